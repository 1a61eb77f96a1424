Imports System.Reflection

Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.PlantProjectSystem
Imports Autodesk.ProcessPower.ProjectManager

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core


''' <summary>
''' Reports whether the drawing open in AutoCAD belongs to the current Plant 3D project, through a
''' property that returns the answer and a sub that only shows it. Both pass a start message to
''' LogAndPrint and then call the private evaluator. The evaluator queries the Plant project
''' utilities, picks one of two resource messages, passes it to LogAndPrint and echoes it in the
''' active editor. No state is kept between calls.
''' </summary>
Public Class Plant3DProjectInfo

    ''' <summary>
    ''' Every read re-runs the check and prints its result again.
    ''' </summary>
    Public Shared ReadOnly Property IsDwgPartOfPlant3D() As Boolean
        Get
            Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

            ' Inside a property getter, reflection reports the accessor's name rather than the
            ' property's.
            LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName & "." & MethodName & " started")

            IsDwgPartOfPlant3D = EvalIsDwgPartOfPlant3D()


        End Get
    End Property

    Public Shared Sub CheckDwgBelongsToPlant3DProject()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName & "." & MethodName & " started")

        ' Used only for the printed result. The Boolean is discarded.
        EvalIsDwgPartOfPlant3D()
    End Sub

    Private Shared Function EvalIsDwgPartOfPlant3D() As Boolean
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim FeedbackStr As String

        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName & "." & MethodName & " started")

        ' False is set first, so every path that does not reach the project check returns False.
        EvalIsDwgPartOfPlant3D = False

        ' No open project, or an exception from the check, gives False.
        Try
            If PlantApplication.CurrentProject Is Nothing Then
                EvalIsDwgPartOfPlant3D = False
            Else
                Dim CurrentProjectsPID As String = ""
                Dim CurrentProjectsDataDir As String = ""

                ' Only DwgProject.IsFromCurrentProject counts as True; any other value returned by
                ' the check gives False.
                EvalIsDwgPartOfPlant3D = (PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(CurrentProjectsPID, CurrentProjectsDataDir) = DwgProject.IsFromCurrentProject)
            End If
        Catch
            EvalIsDwgPartOfPlant3D = False

        End Try

        ' The negative message is the default and is replaced only when the check returned True.
        FeedbackStr = My.Resources.Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT1

        If EvalIsDwgPartOfPlant3D Then FeedbackStr = My.Resources.Licad4Plant3DTheCurrentDwgFileBelongsToThe

        LogAndPrint(FeedbackStr)
        ' Without an active document the result is only logged.
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' The leading and trailing line breaks keep the message on its own command-line line.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & FeedbackStr & vbCrLf)
        End If

    End Function

End Class
