Imports Res = DRALAVIK.Licad4Acad.My.Resources.Resources

Public Class StartTests

    ''' <summary>
    ''' The per-user settings file under the test settings home.
    ''' </summary>
    Private ReadOnly UserSettingsFile As String = IO.Path.Combine(TestHost.SettingsHome, "DRALAVIK", "AutoCAD plugins", "DRALAVIKLicad4Acad", "LICAD3Dplugin.xml")
    ''' <summary>
    ''' The global settings file beside the plug-in assembly.
    ''' </summary>
    Private ReadOnly GlobalSettingsFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(TestHost.PluginPath), "LICAD3Dplugin.xml")

    <Fact>
    Public Sub HostRegistersEveryCommandOfThePlugIn()
        Dim host = TestHost.Start()
        Try
            For Each name In {"L4AL10SET", "L4AL10PART", "L4AL10L3DIMP", "-L4AL10L3DIMP", "L4AL10LICAD", "L4AL10LICAD1", "L4AL10LICAD2",
                              "L4AL10LICAD3", "L4AL10LICAD4", "L4AL10LICAD5", "L4AL10LICADmod", "L4AL10EXPORT"}
                ' Names are compared without regard to case, so L4AL10LICADmod matches however the
                ' host spells it.
                Assert.Contains(name, host.CommandNames, StringComparer.OrdinalIgnoreCase)
            Next
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub StartPrintsTheLoadedLineWritesTheUserSettingsAndTerminateSavesThem()
        ' Deleted first, so its existence after Start shows that Start wrote it.
        If IO.File.Exists(UserSettingsFile) Then IO.File.Delete(UserSettingsFile)
        Dim host = TestHost.Start()
        Try
            Assert.Contains(String.Format(Res.DOTNET_assembly_XXX_loaded, TestHost.PluginPath, "1.0.0.0"), host.Transcript)
            Assert.True(IO.File.Exists(UserSettingsFile))
            ' Deleted again, so its existence after Finish shows that termination saved it.
            IO.File.Delete(UserSettingsFile)
        Finally
            host.Finish()
        End Try
        Assert.True(IO.File.Exists(UserSettingsFile))
    End Sub

    <Fact>
    Public Sub LoadIsAbortedByAnotherHostVersionOrAMissingCatalogue()
        Dim host As AcadHost.HostSession = Nothing
        ' Start(22) runs a host of version 22. The box names 21 as the version the plug-in was
        ' built for and 22 as the running one, and the plug-in then registers nothing.
        Dim boxes = TestHost.AnswerBoxes(Sub() host = TestHost.Start(22))
        Assert.Contains(boxes, Function(b) b.Contains(String.Format(Res.AssemblyDesignedForAutoCADVersionX0XX1Plea, 21, vbCrLf, "22.0")))
        Assert.Null(host.ExtensionApplication)
        Assert.Empty(host.CommandNames)

        ' A global settings file naming a catalogue that does not exist.
        IO.File.WriteAllText(GlobalSettingsFile, "<ClsLicad4AcadGlobalXmlConfig><DatabaseName>/nowhere/catalog.fdb</DatabaseName></ClsLicad4AcadGlobalXmlConfig>")
        ' The file is read while it may not be written, as in an installation folder that users may only read.
        Try
            Using IO.File.OpenRead(GlobalSettingsFile)
                boxes = TestHost.AnswerBoxes(Sub() host = TestHost.Start())
            End Using
        Finally
            ' Deleted in Finally so no later start reads this file.
            IO.File.Delete(GlobalSettingsFile)
        End Try
        ' The missing catalogue is reported in a box, and the load stops without an extension
        ' application.
        Assert.Contains(boxes, Function(b) b.Contains(String.Format(Res.DatabaseFileX0NotFound, "/nowhere/catalog.fdb")))
        Assert.Contains(Res.LoadingAborted, host.Transcript)
        Assert.Null(host.ExtensionApplication)
    End Sub

    <Fact>
    Public Sub ADrawingWithoutTheSupportLayerGetsTheWarningWhenOpened()
        Dim host = TestHost.Start()
        Try
            ' The first drawing's support layer is the default "0", so no warning appears.
            Assert.DoesNotContain(Res.Licad4AcadSelectedLayerForDRALAVIKSupportsNo, host.Transcript)
            DRALAVIK.Licad4Acad.My.LicadAcadPlugInSettings.Layer_Support = "DRALAVIK_SUPPORTS"
            ' With the support layer set to one the new drawing lacks, NEW prints the warning.
            Assert.Contains(Res.Licad4AcadSelectedLayerForDRALAVIKSupportsNo, host.Execute("NEW"))
            Assert.Contains("Layers: 0, DRALAVIK_SUPPORTS", host.Execute("LAYER", "DRALAVIK_SUPPORTS", "LIST"))
            ' Once the layer exists, starting a LICAD command (then cancelled) prints no warning.
            Assert.DoesNotContain(Res.Licad4AcadSelectedLayerForDRALAVIKSupportsNo, host.Execute("L4AL10LICAD1", "*Cancel*"))
        Finally
            ' Restores the default layer so later tests see no warning.
            DRALAVIK.Licad4Acad.My.LicadAcadPlugInSettings.Layer_Support = "0"
            host.Finish()
        End Try
    End Sub

End Class
