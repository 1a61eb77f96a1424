''' <summary>
''' Plain records shared by the part builders, the L3D import and the LICAD link.
''' </summary>
Module TypeDefs

    ''' <summary>
    ''' A point or direction in millimetres, copied by value.
    ''' </summary>
    Public Structure Vector
        Public x, y, z As Double
    End Structure

    ''' <summary>
    ''' One row of a support's part list (L3D file or LICAD part list).
    ''' </summary>
    Public Structure TpartListData
        Public typ, Typ_NEW, Material, Description, Dimension As String
        Public Ori, Rot90, Ori_Bottom, topCon, No, Qty As Integer
        Public E_DIM, pipe, width, Xoff, Yoff, zoff, Weight As Double
    End Structure

    ''' <summary>
    ''' The support's summary: height, widths, position and angles (mm, degrees), its marks and points.
    ''' </summary>
    Public Structure TSupportdata
        Public height, breiteEingabe, breiteDB, Xcoor, Ycoor, Zcoor, Xangle, Yangle, Zangle As Double
        Public Hangermark, LicadDrwNo As String
        Public PipeCenter As Autodesk.AutoCAD.Geometry.Point3d
        Public ConnectionPoints() As Autodesk.AutoCAD.Geometry.Point3d
    End Structure

End Module
