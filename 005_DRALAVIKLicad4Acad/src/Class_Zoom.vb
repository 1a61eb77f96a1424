' Moves the active AutoCAD view to a rectangle by building a ZOOM Window command string and
' queuing it on the document. ZoomToEntity first converts an entity's extents into the current
' UCS. ZoomWindow passes its corners straight through. ScreenFromDrawingPoint converts a drawing
' point to desktop pixel coordinates via the editor and a window handle.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows


Public Class Class_Zoom

	<DllImport("user32.dll")>
	Public Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef pt As System.Drawing.Point) As Boolean
	End Function


	Public Shared Sub ZoomToEntity(ByVal ent As Entity)
		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim acCurDb As Database = doc.Database
		Dim ed As Editor = doc.Editor

		'set the bounds
		Dim bounds As Extents3d = ent.GeometricExtents
		' Geometric extents are in world coordinates, but typed ZOOM points are read in the
		' current UCS, so the box is mapped back through the inverse UCS.
		bounds.TransformBy(ed.CurrentUserCoordinateSystem.Inverse)

		ZoomWin3(ed, bounds.MinPoint(), bounds.MaxPoint())
	End Sub

	Public Shared Sub ZoomWindow(min As Point3d, max As Point3d)
		ZoomWin3(Application.DocumentManager.MdiActiveDocument.Editor, min, max)
	End Sub

	Private Shared Sub ZoomWin3(ed As Editor, min As Point3d, max As Point3d)
		' Point3d text looks like "(1,2,3)"; dropping the first and last characters leaves
		' "1,2,3", a form the command line accepts as a point.
		Dim MinPoint As String = min.ToString(System.Globalization.CultureInfo.InvariantCulture).Substring(1, min.ToString().Length - 2)
		Dim MaxPoint As String = max.ToString(System.Globalization.CultureInfo.InvariantCulture).Substring(1, max.ToString().Length - 2)
		' The trailing space ends the last point's input. The command is queued and runs after the
		' current command returns.
		Dim _sCmd As String = "_.ZOOM _W " & MinPoint & " " & MaxPoint & " "
		Try
			ed.Document.SendStringToExecute(_sCmd, False, False, False)
		Catch ex As System.Exception
			GlobalFunctions.ShowExceptionMessage("Can not zoom to support!", ex)
		End Try
	End Sub

	Private Shared Function ScreenFromDrawingPoint(ByVal ed As Editor, ByVal hWnd As IntPtr, ByVal pt As Point3d, ByVal vpNum As Short, ByVal useUcs As Boolean) As System.Drawing.Point
		Dim sp As Point3d = CType(IIf(useUcs, pt.TransformBy(ed.CurrentUserCoordinateSystem), pt), Point3d)
		Dim spt As New System.Drawing.Point()
		' PointToScreen yields client coordinates of the viewport, which ClientToScreen then
		' shifts to desktop coordinates.
		Dim p As System.Windows.Point = ed.PointToScreen(sp, vpNum)
		spt.X = CInt(p.X)
		spt.Y = CInt(p.Y)
		ClientToScreen(hWnd, spt)
		Return spt
	End Function

End Class
