Imports AcadHost

''' <summary>
''' Starts the example host with this plug-in, as a user would. The user's settings go to a folder of the test run.
''' </summary>
Public Module TestHost

    Public ReadOnly SettingsHome As String = IO.Path.Combine(IO.Path.GetTempPath(), "licad-tests-" & Process.GetCurrentProcess().Id)

    Public ReadOnly Property PluginPath As String
        Get
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", SettingsHome)
            Return GetType(DRALAVIK.Licad4Acad.Commands).Assembly.Location
        End Get
    End Property

    Public Function Start(Optional version As Integer = 21) As HostSession
        Dim session As New HostSession()
        session.Start(PluginPath, version)
        Return session
    End Function

    ''' <summary>A point as the tests compare it: "x,y,z", invariant, three decimals at most.</summary>
    Public Function Pt(p As Autodesk.AutoCAD.Geometry.Point3d) As String
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###},{1:0.###},{2:0.###}", p.X, p.Y, p.Z)
    End Function

    ''' <summary>
    ''' Runs the action and answers each modal box (MsgBox, MessageBox, modal dialog) that opens meanwhile with the
    ''' given result, as a user's click would. Returns the text of each box (caption: message).
    ''' </summary>
    Public Function AnswerBoxes(action As Action, Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim seen As New List(Of String)
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso Not before.Contains(f)).ToList()
                        Dim field = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        seen.Add(box.Text & ": " & If(field IsNot Nothing, CStr(field.GetValue(box)), ""))
                        before.Add(box)
                        box.DialogResult = answer
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return seen
    End Function

End Module
