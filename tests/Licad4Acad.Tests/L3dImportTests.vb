Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Settings = DRALAVIK.Licad4Acad.My.LicadAcadPlugInSettings

''' <summary>L4AL10L3DIMP / -L4AL10L3DIMP: L3D files written here become support blocks.</summary>
Public Class L3dImportTests

    ''' <summary>
    ''' Created once, when the class is first used, under the test settings home; CreateDirectory
    ''' returns the existing folder if it is already there, so files from earlier runs can remain.
    ''' </summary>
    Private Shared ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(TestHost.SettingsHome, "l3d")).FullName

    ''' <summary>Writes an L3D file (mm): support at 10000,5000,3000 turned 90°, height 6000, with a pin, a buffer
    ''' flipped about X and a plate turned 90° (or no part list).</summary>
    Private Shared Function WriteL3d(name As String, mark As String, Optional withParts As Boolean = True) As String
        ' The two "$*" lines come before the column header. The data row gives height 6000, X
        ' 10000, Y 5000, Z 3000 and a Z angle of 90, which the tests expect back as the block's
        ' rotation.
        Dim lines As New List(Of String) From {
            "$* Hand-written L3D test file",
            "$*     002 / DRW-4711",
            "Height B-EG B-DB X-Coordinate    Angle   Y-Coordinate    Angle   Z-Coordinate    Angle   Hanger-mark",
            "6000 800 800 10000 0 5000 0 3000 90 " & mark}
        ' Without parts the file stops after the support row; BadInputCreatesNothing relies on
        ' this for its "No parts found" message.
        If withParts Then lines.AddRange({
            "Type    Ori Rot90 Ori_Bottom E_DIM Pipe Width X-Value Y-Value Z-Value Top-Con No  Typ Qty Weight   Material Description      Dimension           ",
            "621234  0   0     0          0     0    0     0       0       100     0       1   62  1   0.50     S235     Bolt             M12x100",
            "641050  1   0     0          0     0    0     0       0       400     0       2   64  1   1.25     S235     Buffer           D50",
            "740080  0   1     0          0     0    0     150     0       1500    0       3   74  2   2.00     S355     Plate            80x80"})
        Dim path As String = IO.Path.Combine(Folder, name)
        ' The name may hold a subfolder, as "gui/HM-004.l3d" does, so its folder is created before
        ' writing.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllLines(path, lines)
        Return path
    End Function

    ''' <summary>Catalogue rows of the three parts; the settings the tests rely on.</summary>
    Private Shared Function Start() As AcadHost.HostSession
        ' Each catalogue table is cleared before its row is inserted. The TypNr values match the
        ' Type column of the file, and each table name ends in that row's Typ value (62, 64, 74).
        For Each t In {"TYP62", "TYP64", "TYP74"} : TestCatalog.Clear(t) : Next
        TestCatalog.Insert("TYP62", "TypNr", "621234", "a", 12, "B", 100, "x", 20)
        TestCatalog.Insert("TYP64", "TypNr", "641050", "a", 50, "B", 60)
        TestCatalog.Insert("TYP74", "TypNr", "740080", "a", 80, "e", 15)
        Dim host = TestHost.Start()
        ' Reset comes after Start so the defaults replace whatever the previous session saved at
        ' Terminate.
        Reset()
        Return host
    End Function

    ''' <summary>Back to the defaults (Terminate saves the settings for the next session).</summary>
    Private Shared Sub Reset()
        Settings.Layer_Support = "0" : Settings.Layer_Hangermark = "0" : Settings.HangermarkVisible = False
        Settings.SkipOverrideDialog = False : Settings.ZoomToSupport = False : Settings.PartAsBlock = True
    End Sub

    ''' <summary>Runs f on the drawing in a transaction.</summary>
    Private Shared Function Read(Of T)(host As AcadHost.HostSession, f As Func(Of Transaction, BlockTable, T)) As T
        ' Nothing is committed, so disposing the transaction leaves the drawing unchanged.
        Using tr = host.Database.TransactionManager.StartTransaction()
            Return f(tr, DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForRead), BlockTable))
        End Using
    End Function

    ''' <summary>The entities of a block (model space or a definition).</summary>
    Private Shared Function Members(tr As Transaction, bt As BlockTable, name As String) As List(Of Entity)
        Dim btr = DirectCast(tr.GetObject(bt(name), OpenMode.ForRead), BlockTableRecord)
        ' The entities come back in the block's own order; the tests rely on this, with index 0
        ' being the mark text.
        Return btr.Cast(Of ObjectId)().Select(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
    End Function

    Private Shared Function Text(p As Point3d) As String
        ' Adding 0.0 turns a rounded -0 into +0, so it prints as "0". Invariant culture keeps the
        ' decimal point, so 10000 / 25.4 prints as "393.701".
        Return String.Join(",", {p.X, p.Y, p.Z}.Select(Function(c) (Math.Round(c, 3) + 0.0).ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>"block position rotation(degrees) normal layer" of a reference.</summary>
    Private Shared Function Text(br As BlockReference) As String
        ' The rotation is given in whole degrees (pi/2 gives 90). The normal is printed as a point
        ' offset from the origin, for example "0,0,-1" for a flipped part.
        Return br.Name & " " & Text(br.Position) & " " & Math.Round(br.Rotation * 180 / Math.PI) & " " & Text(Point3d.Origin + br.Normal) & " " & br.Layer
    End Function

    <Fact>
    Public Sub TypedPathGivesOneSupportBlockWithThePartsAtTheirOffsets()
        Dim host = Start()
        Try
            ' Creates both layers first, so the layer settings below name layers that exist in the
            ' drawing.
            host.Execute("LAYER", "SUPPORTS", "LAYER", "MARKS")
            Settings.Layer_Support = "SUPPORTS" : Settings.Layer_Hangermark = "MARKS" : Settings.HangermarkVisible = True
            ' The mark HM-001 gives the block name HM_001, and no message box may appear.
            Dim boxes = TestHost.AnswerBoxes(Sub() host.Execute("-L4AL10L3DIMP", WriteL3d("HM 001.l3d", "HM-001")))
            Assert.Empty(boxes)
            Read(host, Function(tr, bt)
                           Dim refs = Members(tr, bt, BlockTableRecord.ModelSpace).Cast(Of BlockReference)().ToList()
                           Assert.Equal({"HM_001 10000,5000,3000 90 0,0,1 SUPPORTS"}, refs.Select(Function(r) Text(r)))
                           ' The first two xdata values, application name and "L3DIMP", must be on
                           ' both the reference and its block definition.
                           Assert.Equal({"DRALAVIK_SUPPORT", "L3DIMP"}, refs(0).XData.AsArray().Take(2).Select(Function(v) CStr(v.Value)))
                           Assert.Equal({"DRALAVIK_SUPPORT", "L3DIMP"}, tr.GetObject(bt(refs(0).Name), OpenMode.ForRead).XData.AsArray().Take(2).Select(Function(v) CStr(v.Value)))
                           Dim ents = Members(tr, bt, "HM_001")
                           ' With HangermarkVisible on, the first entity of the definition is the
                           ' mark text. It sits at the block origin with rotation 0, so it turns
                           ' with the reference.
                           Dim mark = DirectCast(ents(0), DBText)
                           ' The block turns the text with the support.
                           Assert.Equal("HM-001 MARKS 0,0,0 0", mark.TextString & " " & mark.Layer & " " & Text(mark.Position) & " " & mark.Rotation)
                           ' Part Z is the height minus the file's Z-Value: 6000-100=5900,
                           ' 6000-400=5600, 6000-1500=4500. The buffer (Ori 1) gets normal 0,0,-1,
                           ' and the plate (Rot90 1, X-Value 150) gets 90° at x=150. All parts
                           ' stay on layer 0.
                           Assert.Equal({"DRALAVIK_621234 0,0,5900 0 0,0,1 0", "DRALAVIK_641050 0,0,5600 0 0,0,-1 0", "DRALAVIK_740080 150,0,4500 90 0,0,1 0"},
                                        ents.Skip(1).Select(Function(e) Text(DirectCast(e, BlockReference))))
                           ' PartListData keeps each row's Typ column in file order.
                           Assert.Equal({"62", "64", "74"}, DRALAVIK.Licad4Acad.GlobalVars.PartListData.Select(Function(p) p.Typ_NEW))
                           Return 0
                       End Function)
        Finally
            ' Done in Finally so the changed layer and mark settings are not saved for later
            ' sessions.
            Reset()
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub SecondImportOfTheSameMarkReplacesTheSupport()
        Dim host = Start()
        Try
            ' Lets the second import replace the existing support without the override question,
            ' which is why no box is expected.
            Settings.SkipOverrideDialog = True
            ' Both marks give the block name HM_001; the support's xdata keeps the mark.
            Dim boxes = TestHost.AnswerBoxes(Sub() host.Execute("-L4AL10L3DIMP", WriteL3d("HM-001.l3d", "HM-001"), "-L4AL10L3DIMP", WriteL3d("HM_001.l3d", "HM_001")))
            Assert.Empty(boxes)
            Read(host, Function(tr, bt)
                           Dim refs = Members(tr, bt, BlockTableRecord.ModelSpace).Cast(Of BlockReference)().ToList()
                           Assert.Equal({"HM_001 10000,5000,3000 90 0,0,1 0"}, refs.Select(Function(r) Text(r)))
                           ' The last xdata value holds the mark of the latest import, HM_001, not
                           ' the first mark, HM-001.
                           Assert.Equal("HM_001", refs(0).XData.AsArray().Last().Value)
                           Assert.Equal(1, bt.Cast(Of ObjectId)().Count(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord).Name = "HM_001"))
                           ' HangermarkVisible is False here, so the single definition holds only
                           ' the three parts and no mark text.
                           Assert.Equal(3, Members(tr, bt, "HM_001").Count)
                           Return 0
                       End Function)
        Finally
            Reset()
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub BadInputCreatesNothing()
        Dim host = Start()
        Try
            ' A block of the mark's name that is no support.
            Using tr = host.Database.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
                Dim plain As New BlockTableRecord With {.Name = "PLAIN"}
                bt.Add(plain) : tr.AddNewlyCreatedDBObject(plain, True)
                tr.Commit()
            End Using
            Dim boxes = TestHost.AnswerBoxes(Sub() host.Execute("-L4AL10L3DIMP", WriteL3d("HM-003.l3d", "HM-003", False),
                                                                "-L4AL10L3DIMP", WriteL3d("PLAIN.l3d", "PLAIN")))
            ' Each failed import gives exactly one box, in call order: the partless file first,
            ' then the clashing mark.
            Assert.Equal(2, boxes.Count)
            Assert.Contains("No parts found. Aborting L3D file processing.", boxes(0))
            Assert.Contains("Support PLAIN not imported: a Block named PLAIN already exists and is not a DRALAVIK support.", boxes(1))
            Read(host, Function(tr, bt)
                           Assert.Empty(Members(tr, bt, BlockTableRecord.ModelSpace))
                           ' Names starting with "*" are the layout blocks such as model space;
                           ' apart from them only PLAIN may exist.
                           Assert.Equal({"PLAIN"}, bt.Cast(Of ObjectId)().Select(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord).Name).Where(Function(n) Not n.StartsWith("*")))
                           Return 0
                       End Function)
        Finally
            Reset()
            host.Finish()
        End Try
    End Sub

    ''' <summary>The file dialog starts in the last folder; the user types a name relative to it and clicks Open. The
    ''' drawing is imperial: the support lands at the coordinates / 25.4 and the zoom window holds it.</summary>
    <Fact>
    Public Sub DialogImportsTheChosenFileRemembersItsFolderAndZoomsToTheSupport()
        Dim host = Start()
        Try
            ' MEASUREMENT 0 makes the drawing imperial, so the millimetre coordinates are divided
            ' by 25.4.
            host.Execute("MEASUREMENT", "0")
            Settings.CurrL3Dpath = Folder : Settings.ZoomToSupport = True
            WriteL3d("gui/HM-004.l3d", "HM-004")
            ' The timer polls every 50 ms while the modal file dialog runs inside host.Execute. It
            ' stops on first finding the dialog so it acts once, types the relative name into the
            ' editable combo box and clicks the accept button.
            Using timer As New Timer With {.Interval = 50}
                AddHandler timer.Tick,
                    Sub()
                        Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                        If dialog Is Nothing Then Return
                        timer.Stop()
                        dialog.Controls.OfType(Of ComboBox)().Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = "gui/HM-004.l3d"
                        DirectCast(dialog.AcceptButton, Button).PerformClick()
                    End Sub
                timer.Start()
                host.Execute("L4AL10L3DIMP")
            End Using
            ' The folder remembered is the chosen file's folder, Folder\gui, not the folder the
            ' dialog started in.
            Assert.Equal(IO.Path.Combine(Folder, "gui"), Settings.CurrL3Dpath)
            Dim support = Read(host, Function(tr, bt) DirectCast(Members(tr, bt, BlockTableRecord.ModelSpace).Single(), BlockReference))
            ' 10000/25.4 = 393.7008 gives 393.701; 5000/25.4 gives 196.85 and 3000/25.4 gives
            ' 118.11.
            Assert.Equal("HM_004 393.701,196.85,118.11 90 0,0,1 0", Text(support))
            Dim box = support.GeometricExtents, window = host.ZoomWindows.Last()
            ' For each axis, both corners of the support's extents must lie between the last zoom
            ' window's two corners.
            For i = 0 To 2
                Assert.InRange(box.MinPoint.Coordinate(i), window(0).Coordinate(i), window(1).Coordinate(i))
                Assert.InRange(box.MaxPoint.Coordinate(i), window(0).Coordinate(i), window(1).Coordinate(i))
            Next
        Finally
            Reset()
            host.Finish()
        End Try
    End Sub

End Class
