Imports Autodesk.AutoCAD.DatabaseServices
Imports AcadHost
Imports DRALAVIK.Licad4Acad
Imports Settings = DRALAVIK.Licad4Acad.My.LicadAcadPlugInSettings

''' <summary>
''' L4AL10SET (the settings dialog) and L4AL10PART (placing one catalogue part by hand), through the host and the
''' plug-in's own dialogs.
''' </summary>
Public Class SettingsAndPartTests

    ''' <summary>
    ''' These strings have the form Placed writes: block name, insertion point, then the
    ''' definition's xdata as (type code, value) pairs. The type 65 part carries its dimension
    ''' twice, as the name suffix E900 and as a 1040 real.
    ''' </summary>
    Private Const Type74Block As String = "DRALAVIK_740080 (100,200,0) (1001,DRALAVIK_PART) (1000,PartNo) (1000,740080)"
    Private Const Type65Block As String = "DRALAVIK_651200_E900 (300,-50,10) (1001,DRALAVIK_PART) (1000,PartNo) (1000,651200) (1000,Edim) (1040,900)"

    <Fact>
    Public Sub SettingsDialogSavesWhatWasSetAndTheNextStartReadsItBack()
        ' The layer boxes can offer SUPPORTS and MARKS only because StartWithLayers made them.
        Dim host = StartWithLayers()
        Try
            host.Execute("L4AL10SET")
            Dim dlg = OpenForm(Of dlg_LicadAcadPlugInSettings)()
            ' The boxes list layer "0" plus the two new layers. They are compared sorted, since
            ' their order is not checked.
            Assert.Equal({"0", "MARKS", "SUPPORTS"}, dlg.cbLayerSupport.Items.Cast(Of String)().OrderBy(Function(s) s))
            dlg.cbLayerSupport.SelectedItem = "SUPPORTS"
            dlg.cbLayerHangermark.SelectedItem = "MARKS"
            dlg.chkbChangeToModelSpace.Checked = True
            dlg.chkbZoomToSupport.Checked = True
            dlg.chkbSkipConfirmOverride.Checked = True
            dlg.chkbWriteHangermark.Checked = True
            dlg.tbFontHeight.Text = "250"
            dlg.cbPartAsBlock.Checked = False
            ' BtnDone saves the settings, and Finish ends the first session before the second
            ' start.
            dlg.BtnDone.PerformClick()
            host.Finish()

            ' Defaults are put in memory but not saved. The values checked below can therefore
            ' only come from the file the next start reads.
            ResetSettings(False)
            host = StartWithLayers()
            host.Execute("L4AL10SET")
            dlg = OpenForm(Of dlg_LicadAcadPlugInSettings)()
            Assert.Equal({"SUPPORTS", "MARKS", "True", "True", "True", "True", "250", "False"},
                         {dlg.cbLayerSupport.SelectedItem, dlg.cbLayerHangermark.SelectedItem, dlg.chkbChangeToModelSpace.Checked.ToString(),
                          dlg.chkbZoomToSupport.Checked.ToString(), dlg.chkbSkipConfirmOverride.Checked.ToString(),
                          dlg.chkbWriteHangermark.Checked.ToString(), dlg.tbFontHeight.Text, dlg.cbPartAsBlock.Checked.ToString()})
        Finally
            host.Finish()
            ' Writes the defaults to the file so later tests start from default settings.
            ResetSettings(True)
        End Try
    End Sub

    <Fact>
    Public Sub FontHeightThatIsNoNumberShowsItsMessageAndNothingIsSaved()
        Dim host = TestHost.Start()
        Try
            ' Text of the settings file before the dialog opens, compared at the end.
            Dim before = IO.File.ReadAllText(SettingsFile)
            host.Execute("L4AL10SET")
            Dim dlg = OpenForm(Of dlg_LicadAcadPlugInSettings)()
            ' Flipping a checkbox makes any save change the file, so an unchanged file shows that
            ' nothing was written.
            dlg.chkbSkipConfirmOverride.Checked = Not dlg.chkbSkipConfirmOverride.Checked
            dlg.tbFontHeight.Text = "12x"
            ' The click with "12x" must give exactly one box, starting with InvalidCastException,
            ' and no save.
            Dim boxes = TestHost.AnswerBoxes(Sub() dlg.BtnDone.PerformClick())
            Assert.Single(boxes)
            Assert.StartsWith("InvalidCastException:", boxes(0))
            Assert.Equal(before, IO.File.ReadAllText(SettingsFile))
        Finally
            host.Finish()
            ResetSettings(True)
        End Try
    End Sub

    ''' <summary>The checkbox "show hanger mark" and the L3D import use one setting.</summary>
    <Fact>
    Public Sub HangerMarkCheckboxPutsTheMarkIntoTheImportedSupport()
        InsertCatalogue()
        Dim file = IO.Path.GetTempFileName()
        ' The L3D file has a header, one support line whose last column is the hanger mark HM-001,
        ' then a part header and one part, 740080. Columns are separated by spaces.
        IO.File.WriteAllLines(file, {
            "Height B-EG B-DB X-Coordinate    Angle   Y-Coordinate    Angle   Z-Coordinate    Angle   Hanger-mark",
            "1500 800 800 10000 0 5000 0 3000 0 HM-001",
            "Type    Ori Rot90 Ori_Bottom E_DIM Pipe Width X-Value Y-Value Z-Value Top-Con No  Qty Weight   Material Description      Dimension           ",
            "740080  0   0     0          0     0    0     0       0       1500    0       1   1   2.00     S355     Plate            80x80"})
        Dim host = StartWithLayers()
        Try
            host.Execute("L4AL10SET")
            Dim dlg = OpenForm(Of dlg_LicadAcadPlugInSettings)()
            ' The checkbox and the mark layer are set and saved through the dialog before the
            ' import reads them.
            dlg.chkbWriteHangermark.Checked = True
            dlg.cbLayerHangermark.SelectedItem = "MARKS"
            dlg.BtnDone.PerformClick()
            host.Execute("-L4AL10L3DIMP", file)
            Dim texts As New List(Of String)
            Using tr = host.Database.TransactionManager.StartTransaction()
                ' Every block table record is searched, model space and definitions alike, so the
                ' mark is found wherever the import put it.
                For Each btrId As ObjectId In DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                    For Each id As ObjectId In DirectCast(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                        Dim text = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                        If text IsNot Nothing Then texts.Add(text.TextString & " on " & text.Layer)
                    Next
                Next
            End Using
            ' Exactly one text is found, and it is on the chosen layer.
            Assert.Equal({"HM-001 on MARKS"}, texts)
        Finally
            host.Finish()
            IO.File.Delete(file)
            ResetSettings(True)
        End Try
    End Sub

    <Fact>
    Public Sub PartsOfTwoTypesArePlacedAtTheTypedPointsAsPartBlocks()
        InsertCatalogue()
        Dim host = TestHost.Start()
        Try
            host.Execute("L4AL10PART")
            Dim dlg = OpenForm(Of InsPartManDialog)()
            ' TYPE72 has ManSelAllowed 0, so it is not offered; only the two other types are
            ' listed.
            Assert.Equal({"TYPE74", "TYPE65, 66 & 67"}, dlg.cbType.Items.Cast(Of DataRowView)().Select(Function(r) CStr(r("TypSchluessel"))))
            Assert.Empty(TestHost.AnswerBoxes(
                Sub()
                    ' TYPE74 shows no L box, so its empty L is never typed. The type 65 part gets
                    ' L 900, which appears as E900 in its block name.
                    Place(host, dlg, "TYPE74", "", "100,200,0")
                    Place(host, dlg, "TYPE65, 66 & 67", "900", "300,-50,10")
                End Sub))
            Assert.Equal({Type74Block, Type65Block}, Placed(host))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub InsertWithAnEmptyDimensionShowsItsMessageAndPlacesNothing()
        InsertCatalogue()
        Dim host = TestHost.Start()
        Try
            host.Execute("L4AL10PART")
            Dim dlg = OpenForm(Of InsPartManDialog)()
            ' With point Nothing nothing is queued. The click must stop at the empty-L check and
            ' show that message only.
            Assert.Equal({": No L dimension entered."}, TestHost.AnswerBoxes(Sub() Place(host, dlg, "TYPE65, 66 & 67", "", Nothing)))
            Assert.Empty(Placed(host))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PartInAnEnglishDrawingLandsAtTheTypedPoint()
        InsertCatalogue()
        Dim host = TestHost.Start()
        Try
            ' MEASUREMENT 0 sets the drawing to English units. The part must still land at
            ' 100,200,0 with the same block name and xdata.
            host.Execute("MEASUREMENT", "0")
            host.Execute("L4AL10PART")
            Place(host, OpenForm(Of InsPartManDialog)(), "TYPE74", "", "100,200,0")
            Assert.Equal({Type74Block}, Placed(host))
        Finally
            host.Finish()
        End Try
    End Sub

    ''' <summary>A part definition the user purged is made again by the next insert of that part; an article number that
    ''' fills the first 32 characters of the name keeps one definition per L.</summary>
    <Fact>
    Public Sub PurgedPartIsDefinedAgainAndALongArticleNumberKeepsOneDefinitionPerL()
        InsertCatalogue()
        TestCatalog.Clear("TYP65")
        ' Replaces the single TYP65 row with one whose article number is long and contains
        ' hyphens.
        TestCatalog.Insert("TYP65", "TypNr", "651200-HOT-DIP-GALVANISED", "l", 1200.0, "D2", 40.0)
        Dim host = TestHost.Start()
        Try
            host.Execute("L4AL10PART")
            Dim dlg = OpenForm(Of InsPartManDialog)()
            Place(host, dlg, "TYPE74", "", "100,200,0")
            ' The user erases the part and purges its definition; the erased record keeps the name.
            Using tr = host.Database.TransactionManager.StartTransaction()
                Dim modelSpace = DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace)
                Dim ref = DirectCast(tr.GetObject(DirectCast(tr.GetObject(modelSpace, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Single(), OpenMode.ForWrite), BlockReference)
                ref.Erase()
                ' The reference and its definition are erased and committed before the next insert
                ' of the same part.
                tr.GetObject(ref.BlockTableRecord, OpenMode.ForWrite).Erase()
                tr.Commit()
            End Using
            Assert.Empty(TestHost.AnswerBoxes(
                Sub()
                    ' Re-inserting TYPE74 must define the part again, giving the same name and
                    ' definition xdata as the first insert.
                    Place(host, dlg, "TYPE74", "", "100,200,0")
                    ' Inserting the long article number with L 900 and then L 1000 must give two
                    ' definitions. The asserted names turn the hyphens into underscores and end in
                    ' _E900 and _E1000.
                    Place(host, dlg, "TYPE65, 66 & 67", "900", "0,0,0")
                    Place(host, dlg, "TYPE65, 66 & 67", "1000", "0,0,0")
                End Sub))
            Assert.Equal({Type74Block,
                          "DRALAVIK_651200_HOT_DIP_GALVANISED_E900 (0,0,0) (1001,DRALAVIK_PART) (1000,PartNo) (1000,651200-HOT-DIP-GALVANISED) (1000,Edim) (1040,900)",
                          "DRALAVIK_651200_HOT_DIP_GALVANISED_E1000 (0,0,0) (1001,DRALAVIK_PART) (1000,PartNo) (1000,651200-HOT-DIP-GALVANISED) (1000,Edim) (1040,1000)"},
                         Placed(host))
        Finally
            host.Finish()
        End Try
    End Sub

    ''' <summary>Another command that opens and closes the catalogue must leave the open dialog its connection.</summary>
    <Fact>
    Public Sub PartDialogStillReadsTheCatalogueAfterAnotherCommandUsedIt()
        InsertCatalogue()
        Dim host = TestHost.Start()
        Try
            host.Execute("L4AL10PART")
            Dim dlg = OpenForm(Of InsPartManDialog)()
            ' The import of a file that does not exist opens and closes the catalogue while the
            ' part dialog is still open.
            host.Execute("-L4AL10L3DIMP", "/nonexistent.l3d")
            ' Afterwards the dialog must still read type 65 and place its part without any box.
            Assert.Empty(TestHost.AnswerBoxes(Sub() Place(host, dlg, "TYPE65, 66 & 67", "900", "300,-50,10")))
            Assert.Equal({Type65Block}, Placed(host))
        Finally
            host.Finish()
        End Try
    End Sub

    ''' <summary>The allowed range beside each dimension box (type 30: blocking position and E, type 65: L) is as high as
    ''' its line, so that it is drawn. The dialog opens on type 30, the first type, whose E range has its own columns.</summary>
    <Fact>
    Public Sub RangeBesideEachDimensionBoxIsAsHighAsItsLine()
        InsertCatalogue()
        ' Clearing the types table drops the three types from InsertCatalogue. The TYP65 row with
        ' l 1200 stays and yields the L range 1200 .. 1200.
        TestCatalog.Clear("DralavikTypes") : TestCatalog.Clear("TYP30")
        TestCatalog.Insert("DralavikTypes", "ID", 4, "TypSchluessel", "TYPE30", "TabName", "TYP30", "ManSelAllowed", 1, "BlockPos", 1, "Edim", 1)
        TestCatalog.Insert("DralavikTypes", "ID", 2, "TypSchluessel", "TYPE65, 66 & 67", "TabName", "TYP65", "ManSelAllowed", 1, "Ldim", 1)
        ' This one TYP30 row gives the E range 150 .. 400. The blocking position range shows 0 ..
        ' 0.
        TestCatalog.Insert("TYP30", "TypNr", "300012", "Emin", 150.0, "Emax", 400.0)
        Dim host = TestHost.Start()
        Try
            Assert.Empty(TestHost.AnswerBoxes(Sub() host.Execute("L4AL10PART")))
            Dim dlg = OpenForm(Of InsPartManDialog)()
            Dim shown As New List(Of String)
            For Each type In {"TYPE30", "TYPE65, 66 & 67"}
                dlg.cbType.SelectedIndex = dlg.cbType.FindStringExact(type)
                ' Only the visible labels are checked, in the order blocking position, E, L. Type
                ' 30 shows two and type 65 shows one, which gives the three asserted texts.
                For Each info In {dlg.lBlockPosInfo, dlg.lEdimInfo, dlg.lLdimInfo}.Where(Function(l) l.Visible)
                    shown.Add(info.Text)
                    Assert.True(info.Height >= info.PreferredHeight, info.Name & ": " & info.Height & " < " & info.PreferredHeight)
                Next
            Next
            Assert.Equal({"( 0 .. 0)", "( 150 .. 400)", "( 1200 .. 1200)"}, shown)
        Finally
            host.Finish()
        End Try
    End Sub

    ''' <summary>A type whose parts lie in two tables lists the parts of both; E typed inside a range that runs downwards
    ''' (type 16.15: e 400 less the travel 75) is kept, and the blocking position is its distance from e.</summary>
    <Fact>
    Public Sub TwoTablesGiveOnePartListAndEInsideADownwardRangeIsKept()
        For Each table In {"DralavikTypes", "TYP11", "TYP65", "TYP16_15"}
            TestCatalog.Clear(table)
        Next
        ' TabName lists two tables separated by a comma. The part box must offer the rows of both:
        ' 112115 from TYP11 and 651200 from TYP65.
        TestCatalog.Insert("DralavikTypes", "ID", 1, "TypSchluessel", "TYPE11", "TabName", "TYP11, TYP65", "ManSelAllowed", 1, "Ldim", 1)
        TestCatalog.Insert("DralavikTypes", "ID", 2, "TypSchluessel", "TYPE16..15", "TabName", "TYP16_15", "ManSelAllowed", 1, "BlockPos", 1, "Edim", 1)
        TestCatalog.Insert("TYP11", "TypNr", "112115", "l", 300.0)
        TestCatalog.Insert("TYP65", "TypNr", "651200", "l", 1200.0)
        ' An e of 400 with a travel of 75 makes the allowed E run down from 400 to 325.
        TestCatalog.Insert("TYP16_15", "TypNr", "162115", "e", 400.0)
        Dim host = TestHost.Start()
        Try
            Dim dlg As InsPartManDialog = Nothing
            Assert.Empty(TestHost.AnswerBoxes(Sub()
                                                  host.Execute("L4AL10PART")
                                                  dlg = OpenForm(Of InsPartManDialog)()
                                              End Sub))
            Assert.Equal({"112115", "651200"}, dlg.cbArtNo.Items.Cast(Of Object)().Select(Function(i) CStr(i)))
            dlg.cbType.SelectedIndex = dlg.cbType.FindStringExact("TYPE16..15")
            Assert.Empty(TestHost.AnswerBoxes(Sub()
                                                  ' 350 lies inside 325 .. 400. The loop pumps the
                                                  ' host's events for 1.5 seconds, so any check
                                                  ' triggered by the text change has run before the
                                                  ' fields are read; none of these checks may open a
                                                  ' box.
                                                  dlg.tbEdim.Text = "350"
                                                  Dim checkedBy = Now.AddSeconds(1.5)
                                                  Do While Now < checkedBy
                                                      host.DoEvents() : Threading.Thread.Sleep(20)
                                                  Loop
                                              End Sub))
            ' E stays 350, and the blocking position becomes 400 - 350 = 50.
            Assert.Equal({"350", "50"}, {dlg.tbEdim.Text, dlg.tbBlockPos.Text})
        Finally
            host.Finish()
        End Try
    End Sub

    ' ---- helpers ----

    Private Shared ReadOnly Property SettingsFile As String
        Get
            ' Reads a non-public shared field of the settings class by reflection. If the field is
            ' absent, GetField returns Nothing and the call throws.
            Return CStr(GetType(Settings).GetField("m_UserConfigFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing))
        End Get
    End Property

    ''' <summary>Puts the default settings in memory (as a new process has them before it reads its file), and into
    ''' the file if save is set.</summary>
    Private Shared Sub ResetSettings(save As Boolean)
        ' Replacing the shared config object with a new one resets every setting in memory. The
        ' file is written only when save is set.
        GetType(Settings).GetField("m_UserConfig", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, New DRALAVIK.Licad4Acad.My.ClsLicad4AcadUserXmlConfig())
        If save Then Settings.saveUserSettings()
    End Sub

    Private Shared Function StartWithLayers() As HostSession
        Dim host = TestHost.Start()
        ' Creates layers SUPPORTS and MARKS in the new drawing.
        host.Execute("LAYER", "SUPPORTS", "LAYER", "MARKS")
        Return host
    End Function

    Private Shared Sub InsertCatalogue()
        For Each table In {"DralavikTypes", "TYP74", "TYP65"}
            TestCatalog.Clear(table)
        Next
        TestCatalog.Insert("DralavikTypes", "ID", 1, "TypSchluessel", "TYPE74", "TabName", "TYP74", "ManSelAllowed", 1)
        TestCatalog.Insert("DralavikTypes", "ID", 2, "TypSchluessel", "TYPE65, 66 & 67", "TabName", "TYP65", "ManSelAllowed", 1, "Ldim", 1)
        TestCatalog.Insert("DralavikTypes", "ID", 3, "TypSchluessel", "TYPE72", "TabName", "TYP72", "ManSelAllowed", 0)
        TestCatalog.Insert("TYP74", "TypNr", "740080", "a", 80.0, "e", 20.0)
        TestCatalog.Insert("TYP65", "TypNr", "651200", "l", 1200.0, "D2", 40.0)
    End Sub

    Private Shared Function OpenForm(Of T As Form)() As T
        ' Single throws unless exactly one form of the type is open, so each test gets the dialog
        ' its command opened.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>Chooses the type, types L (if the field is shown) and clicks Insert; the drag gets the point.</summary>
    Private Shared Sub Place(host As HostSession, dlg As InsPartManDialog, type As String, l As String, point As String)
        dlg.cbType.SelectedIndex = dlg.cbType.FindStringExact(type)
        If dlg.tbLdim.Visible Then dlg.tbLdim.Text = l
        ' The point is queued before the click, because the click starts the drag that takes it.
        If point IsNot Nothing Then host.Feed(point)
        dlg.btnInsertPart.PerformClick()
        ' Lets the insert finish before the caller's next step.
        host.DoEvents()
    End Sub

    ''' <summary>Each block reference in model space: block name, position and the xdata of its definition.</summary>
    Private Shared Function Placed(host As HostSession) As List(Of String)
        Dim found As New List(Of String)
        Using tr = host.Database.TransactionManager.StartTransaction()
            Dim blocks = DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each id As ObjectId In DirectCast(tr.GetObject(blocks(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                ' DirectCast throws if model space holds anything other than a block reference.
                Dim ref = DirectCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                ' The xdata shown is that of the definition (the block table record), not of the
                ' reference.
                found.Add(ref.Name & " " & ref.Position.ToString() & " " & tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead).XData.ToString())
            Next
        End Using
        Return found
    End Function

End Class
