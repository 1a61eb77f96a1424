' Two shared object ids. GetInfo sets SelectedSupportOid from the pick-first selection, and
' SelectedPipeOid is handed to the pipe centre jig.
Imports System.Resources
Imports System.Windows.Forms
Imports Dralavik.Log
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Module GlobObjects
    Public SelectedPipeOid As ObjectId = Nothing
    Public SelectedSupportOid As ObjectId = Nothing
End Module
