' Checks the active drawing for the plug-in's settings and reports problems. The layer check
' searches the layer table for the name in the Layer_Support setting, and the database check tests
' the Dbok flag. In info mode a problem is written to the command line; otherwise an alert is
' shown and Commands.lise_set is called. CheckAll runs the layer check only.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class CheckSettings
	Public Shared Sub CheckAll(OnlyInfo As Boolean)
		CheckDoc4DralavikSupportLayer(OnlyInfo)
	End Sub

	''' <summary>
	''' Checks, if DRALAVIK-supports layer is available.
	''' </summary>
	''' <param name="OnlyInfo">True = only a message
	''' False = message and ask for settings checking.</param>
	Public Shared Sub CheckDoc4DralavikSupportLayer(ByVal OnlyInfo As Boolean)
		' The search is logged before the active document is tested, so the log line also appears
		' when no drawing is open.
		LogAndPrint(String.Format("Search for layer {0} in document ...", My.LicadAcadPlugInSettings.Layer_Support))

		' MdiActiveDocument is Nothing when no drawing is active; the check is then skipped
		' without any message.
		Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		If acDoc <> Nothing Then
			Dim HasLayer As Boolean = False
			' Start a transaction in the Document's database 
			Dim acDb As Database = acDoc.Database

				' The transaction only reads, and it ends without a Commit, so nothing in the
				' drawing is changed.
				Using acTrans = acDb.TransactionManager.StartTransaction
					' Open the Layer table for read 
					Dim acLyrTbl As LayerTable
					acLyrTbl = acTrans.GetObject(acDb.LayerTableId, OpenMode.ForRead)

					For Each acObjId As ObjectId In acLyrTbl
						' Open the LayerTableRecord 
						Dim acLyrTblRec As LayerTableRecord
						acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
						' Both names are upper-cased, so a setting of "support" matches a layer
						' named "SUPPORT"; the first match sets the flag and stops the loop.
						If My.LicadAcadPlugInSettings.Layer_Support.ToUpper = acLyrTblRec.Name.ToUpper Then HasLayer = True : Exit For
					Next
				End Using
			If HasLayer = False Then
				If OnlyInfo Then
					acDoc.Editor.WriteMessage(vbNewLine & My.Resources.Resources.Licad4AcadSelectedLayerForDRALAVIKSupportsNo)
				Else
					Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog(My.Resources.Resources.Licad4AcadSelectedLayerForDRALAVIKSupportsNo)
					' This is reached only when OnlyInfo is False, after the user has closed the
					' alert.
					Commands.lise_set()
				End If
			End If
		End If
	End Sub

	Public Shared Sub CheckDbSettings(ByVal OnlyInfo As Boolean)
		If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument <> Nothing Then
			' Any nonzero Dbok value is reported as a wrong setting; zero produces no message.
			If GlobalDbVar.DimDataDb.Dbok <> 0 Then
				Dim s As String = My.Resources.Resources.DatabaseSettingNotCorrectPleaseCheck
				LogAndPrint(s)
				If OnlyInfo Then
					Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(s & vbNewLine)
				Else
					Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog(s)
					Commands.lise_set()
				End If
			End If
		End If
	End Sub

End Class
