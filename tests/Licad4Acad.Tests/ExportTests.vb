Imports DRALAVIK.Licad4Acad

''' <summary>Export of catalogue parts, one drawing each (command L4AL10EXPORT, ExportDialog).</summary>
Public Class ExportTests

    ''' <summary>Type 63 (a plain cylinder: length M, diameter S) with two articles, and if asked type 30 (an E dimension
    ''' input); opens the dialog with the export folder the user chose before (ExportPath in the user settings).</summary>
    Private Shared Function OpenDialog(host As AcadHost.HostSession, dir As String, Optional withType30 As Boolean = False) As ExportDialog
        TestCatalog.Clear("DralavikTypes") : TestCatalog.Clear("TYP63") : TestCatalog.Clear("TYP30")
        TestCatalog.Insert("DralavikTypes", "ID", 63, "TypSchluessel", "TYPE63", "TabName", "TYP63", "ManSelAllowed", 1)
        TestCatalog.Insert("TYP63", "TypNr", "630012", "M", 12.0, "G", 0.0, "S", 20.0, "H", 0.0, "Gew", 0.0)
        TestCatalog.Insert("TYP63", "TypNr", "630016", "M", 16.0, "G", 0.0, "S", 24.0, "H", 0.0, "Gew", 0.0)
        If withType30 Then
            TestCatalog.Insert("DralavikTypes", "ID", 30, "TypSchluessel", "TYPE30", "TabName", "TYP30", "ManSelAllowed", 1, "Edim", 1)
            TestCatalog.Insert("TYP30", "TypNr", "300012", "Emin", 150.0, "Emax", 400.0)
        End If
        DRALAVIK.Licad4Acad.My.LicadAcadPlugInSettings.ExportPath = dir
        host.Execute("L4AL10EXPORT")
        host.DoEvents()
        Return Application.OpenForms.OfType(Of ExportDialog)().Single()
    End Function

    <Fact>
    Public Sub ExportWritesOneDrawingPerArticleWithItsPart()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "licad-export-" & Guid.NewGuid().ToString("N"))).FullName
        Dim host = TestHost.Start()
        Try
            Dim dlg = OpenDialog(host, dir)
            Dim boxes = TestHost.AnswerBoxes(Sub() dlg.btnCreate_DWGs.PerformClick())
            Assert.EndsWith("All parts exported.", boxes.Single())
            Dim files = IO.Directory.GetFiles(dir, "*", IO.SearchOption.AllDirectories).Select(Function(f) f.Substring(dir.Length + 1)).OrderBy(Function(f) f)
            Assert.Equal({"TYPE63_3D/630012_3D.dwg", "TYPE63_3D/630016_3D.dwg"}, files)
            Dim first = IO.File.ReadAllText(IO.Path.Combine(dir, "TYPE63_3D", "630012_3D.dwg"))
            Dim second = IO.File.ReadAllText(IO.Path.Combine(dir, "TYPE63_3D", "630016_3D.dwg"))
            Assert.Contains("block=DRALAVIK_630012  position=(0,0,0)", first)
            Assert.Contains("extents=(-10,-10,-6)-(10,10,6)", first)
            Assert.DoesNotContain("630016", first)
            Assert.Contains("block=DRALAVIK_630016  position=(0,0,0)", second)
            Assert.Contains("extents=(-12,-12,-8)-(12,12,8)", second)
            ' The user's own drawing stays as it was.
            Assert.DoesNotContain("DRALAVIK_", host.Execute("LIST"))
        Finally
            host.Finish()
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportToAFolderThatNoLongerExistsWritesNothing()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "licad-export-" & Guid.NewGuid().ToString("N"))).FullName
        Dim host = TestHost.Start()
        Try
            Dim dlg = OpenDialog(host, dir)
            IO.Directory.Delete(dir)
            Dim boxes = TestHost.AnswerBoxes(Sub() dlg.btnCreate_DWGs.PerformClick())
            Assert.EndsWith("Directory does not exist.", boxes.Single())
            Assert.False(IO.Directory.Exists(dir))
        Finally
            host.Finish()
        End Try
    End Sub

    ''' <summary>The dialog takes its minimum width for a type without dimension inputs and its maximum width for one with
    ''' them: each holds every control that is shown.</summary>
    <Fact>
    Public Sub DialogIsWideEnoughForEveryShownControlWithEitherType()
        Dim host = TestHost.Start()
        Try
            Dim dlg = OpenDialog(host, IO.Path.GetTempPath(), True)
            For Each type In {"TYPE63", "TYPE30"}
                dlg.cbType.SelectedIndex = dlg.cbType.FindStringExact(type)
                Assert.Equal(type = "TYPE30", dlg.tbEdim.Visible)
                Assert.Empty(dlg.Controls.Cast(Of Control)().Where(Function(c) c.Visible AndAlso c.Right > dlg.ClientSize.Width).Select(Function(c) type & ": " & c.Name))
            Next
        Finally
            host.Finish()
        End Try
    End Sub

End Class
