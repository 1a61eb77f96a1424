' Builds AutoCAD line and arc entities from TypeDefs.Vector coordinates and returns them without
' adding them to any database, so the caller must append them to a block table record inside its
' own transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Module Draw2dFuncs

    Public Function CreateLine(p1 As TypeDefs.Vector, p2 As TypeDefs.Vector, Optional AxisToExtrude As String = "X") As Autodesk.AutoCAD.DatabaseServices.Entity
        CreateLine = New Line(New Point3d(p1.x, p1.y, p1.z), New Point3d(p2.x, p2.y, p2.z))
    End Function

    Public Function CreateArc(cp As TypeDefs.Vector, radius As Double, startAngle As Double, endAngle As Double, Optional NormalDirection As String = "X") As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim Normal As Vector3d
        ' The normal chooses the plane the arc lies in, and the start and end angles (radians) are
        ' measured in that plane; any string other than "X", "-X", "Y" or "-Y", including "Z" or
        ' lowercase text, gives the Z axis.
        If NormalDirection = "X" Then
            Normal = Vector3d.XAxis
        ElseIf NormalDirection = "-X" Then
            Normal = New Vector3d(-1, 0, 0)
        ElseIf NormalDirection = "Y" Then
            Normal = Vector3d.YAxis
        ElseIf NormalDirection = "-Y" Then
            Normal = New Vector3d(0, -1, 0)
        Else
            Normal = Vector3d.ZAxis
        End If
        CreateArc = New Arc(New Point3d(cp.x, cp.y, cp.z), Normal, radius, startAngle, endAngle)
    End Function

End Module
