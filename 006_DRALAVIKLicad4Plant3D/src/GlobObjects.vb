Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' An empty ObjectId here means nothing has been selected yet.
''' </summary>
Module GlobObjects
    Public SelectedPipeOid As ObjectId = New ObjectId() ' zuletzt selektierte Pipe
    Public SelectedSupportOid As ObjectId = New ObjectId() ' zuletzt selektiertes Support
End Module
