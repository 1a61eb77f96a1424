' Zooms the active AutoCAD view to a rectangle by queuing a typed ZOOM Window command.
' ZoomToEntity first moves an entity's world extents into the current UCS, ZoomWindow takes the
' corners as given, and both format their points through ZoomWin3. ScreenFromDrawingPoint turns a
' drawing point into Windows screen pixels.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Globalization

Public Class Class_Zoom
    <DllImport("user32.dll", EntryPoint:="ClientToScreen")> _
    Public Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef pt As System.Drawing.Point) As Boolean
    End Function

    Public Shared Sub ZoomToEntity(ByVal ent As Entity)
        'connect to acad document
        Dim d As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim dbx As Database = d.Database
        Dim ed As Editor = d.Editor
        Dim exts As Extents3d = ent.GeometricExtents

        ' Points typed at the command line are read in the current UCS, so the world-coordinate
        ' extents are moved into it first.
        exts.TransformBy(ed.CurrentUserCoordinateSystem.Inverse())
        ZoomWin3(ed, exts.MinPoint, exts.MaxPoint)
    End Sub

    Public Shared Sub ZoomWindow(ByVal min As Point3d, ByVal max As Point3d)
        ZoomWin3(Application.DocumentManager.MdiActiveDocument.Editor, min, max)
    End Sub

    Private Shared Sub ZoomWin3(ByVal ed As Editor, ByVal min As Point3d, ByVal max As Point3d)
        ' Point3d.ToString gives "(x,y,z)"; dropping the first and last character leaves "x,y,z",
        ' so (1.5,2,0) becomes 1.5,2,0, and the invariant culture keeps the decimal separator a
        ' dot.
        Dim minstr As String = min.ToString(CultureInfo.InvariantCulture).Substring(1, min.ToString.Length - 2)
        Dim maxstr As String = max.ToString(CultureInfo.InvariantCulture).Substring(1, max.ToString.Length - 2)
        ' The underscore and dot pick the global, non-redefined command name, and the trailing
        ' space acts as Enter.
        Dim cmd1 As String = "_.ZOOM _W " & minstr & " " & maxstr & " "

        Try
            ' The string is queued and runs after the current command returns, not before this
            ' method ends.
            ed.Document.SendStringToExecute(cmd1, False, False, False)
        Catch ex As Exception
            ShowExceptionMessage("Can not zoom to support!", ex)
        End Try
    End Sub

    Private Shared Function ScreenFromDrawingPoint(ByVal ed As Editor, ByVal hWnd As IntPtr, ByVal pt As Point3d, ByVal vpNum As Short, ByVal useUcs As Boolean) As System.Drawing.Point
        'Transform to current UCS?
        Dim newPt As Object = IIf(useUcs = True, pt.TransformBy(ed.CurrentUserCoordinateSystem), pt)
        ' IIf evaluated both branches, so the UCS transform was computed even when useUcs is
        ' False; the boxed result is unboxed here.
        Dim ptTranformed As Point3d = CType(newPt, Point3d)
        Dim screenPt As System.Drawing.Point

        'convert to screen coordinates
        Dim resultPoint As System.Windows.Point = ed.PointToScreen(ptTranformed, vpNum)
        screenPt.X = CInt(resultPoint.X)
        screenPt.Y = CInt(resultPoint.Y)
        ' The PointToScreen result is treated as client coordinates of hWnd and shifted to screen
        ' coordinates in place.
        ClientToScreen(hWnd, screenPt)

        Return screenPt
    End Function

End Class
