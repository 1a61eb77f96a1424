' Decides whether the active drawing belongs to the current Plant 3D project and reports the
' answer to the log and the command line. The property and the Sub both call
' EvalIsDwgPartOfPlant3D, so reading the property also prints a message, and the Sub discards the
' result.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Public Class Plant3DProjectInfo

    Public Shared ReadOnly Property IsDwgPartOfPlant3D As Boolean
        Get
            Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
            LogAndPrint(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.FullName & "." & msMethod & " started")
            ' Nothing is cached, so each read repeats the project check and prints the message
            ' again.
            Return EvalIsDwgPartOfPlant3D()     ' checks and reports
        End Get
    End Property

    Public Shared Sub CheckDwgBelongsToPlant3DProject()
        Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        LogAndPrint(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.FullName & "." & msMethod & " started")
        EvalIsDwgPartOfPlant3D()  ' makes the check and result reporting
    End Sub

    Private Shared Function EvalIsDwgPartOfPlant3D() As Boolean
        Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        LogAndPrint(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.FullName & "." & msMethod & " started")

        Dim res As Boolean = False
        ' A missing project, a result other than kOk or any exception all give False.
        Try
            If Autodesk.ProcessPower.PlantInstance.PlantApplication.CurrentProject Is Nothing Then
                res = False
            Else
                Dim dwg As Autodesk.ProcessPower.ProjectManager.DwgProject
                Dim dwgPath As String = ""
                Dim projPath As String = ""
                dwg = Autodesk.ProcessPower.ProjectManager.PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(dwgPath, projPath)
                If dwg = Autodesk.ProcessPower.ProjectManager.DwgProject.kOk Then
                    res = True
                End If
            End If
        Catch
            res = False
        End Try


        ' This first value is always replaced by one of the two branches below.
        Dim sMsg As String = My.Resources.Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT1
        If res = True Then
            sMsg = My.Resources.Licad4Plant3DTheCurrentDwgFileBelongsToThe
        Else
            sMsg = My.Resources.Licad4Plant3DTheCurrentDwgFileIsnTPartOfTh
        End If
        LogAndPrint(sMsg)
        ' Without an active document only the log line is written.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & sMsg & vbNewLine)
        End If
        Return res
    End Function

End Class
