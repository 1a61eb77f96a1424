Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Res = DRALAVIK.Licad4Acad.My.Resources.Resources

''' <summary>
''' Designing a support in LICAD (L4AL10LICAD1..5, L4AL10LICAD), redesigning it (L4AL10LICADmod) and erasing it.
''' The part-list file stands for the user's design in LICAD; its Z counts down from the first building point.
''' </summary>
Public Class LicadTests

    ''' <summary>
    ''' Start rewrites this part list for each test. The LICAD_STANDIN_PARTLIST environment variable
    ''' carries its path to the running host.
    ''' </summary>
    Private ReadOnly PartList As String = IO.Path.Combine(TestHost.SettingsHome, "licad-partlist.txt")
    ''' <summary>
    ''' Each Start deletes and recreates this folder. The stored support files and the empty-folder
    ''' check in the version test therefore see only what the current test made.
    ''' </summary>
    Private ReadOnly ProjectDir As String = IO.Path.Combine(TestHost.SettingsHome, "licad-project")

    ''' <summary>
    ''' The files, environment variables and catalogue row are set before TestHost.Start. The
    ''' project folder is written into the drawing properties afterwards, because that needs the
    ''' running host. Each parts entry reads "PartNo X Y Z": X and Y are added to the pipe centre,
    ''' and Z is taken off the first building point.
    ''' </summary>
    Private Function Start(ParamArray parts As String()) As AcadHost.HostSession
        If IO.Directory.Exists(ProjectDir) Then IO.Directory.Delete(ProjectDir, True)
        IO.Directory.CreateDirectory(ProjectDir)
        IO.File.WriteAllLines(PartList, {"PartNo X Y Z"}.Concat(parts))
        Environment.SetEnvironmentVariable("LICAD_STANDIN_PARTLIST", PartList)
        Environment.SetEnvironmentVariable("LICAD_STANDIN_VERSION", Nothing)
        ' The single TYP62 row holds article number 620001, which every part list in this file
        ' uses.
        TestCatalog.Clear("TYP62")
        TestCatalog.Insert("TYP62", "TypNr", "620001", "a", 20, "B", 100, "x", 20)
        Dim host = TestHost.Start()
        host.Execute("DWGPROPS", "DRALAVIK_LICAD_V10_PRJ_DIR", ProjectDir)
        Return host
    End Function

    ''' <summary>Runs the lines; no box may open.</summary>
    Private Function Run(host As AcadHost.HostSession, ParamArray lines As String()) As String
        Dim output As String = Nothing
        ' AnswerBoxes runs the commands but returns only the boxes it answered, so the output is
        ' captured inside the lambda. An empty box list means no message box opened.
        Assert.Empty(TestHost.AnswerBoxes(Sub() output = host.Execute(lines)))
        Return output
    End Function

    ''' <summary>The support references in model space: handle, block name, xdata values, world positions of its parts.</summary>
    Private Function Supports(host As AcadHost.HostSession) As List(Of Tuple(Of Long, String, String(), String()))
        Dim found As New List(Of Tuple(Of Long, String, String(), String()))
        Using tr As Transaction = host.Database.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each id As ObjectId In DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim br = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                ' Every entity that is not a block reference, or that carries no xdata, is
                ' skipped, so only tagged references are listed.
                If br Is Nothing OrElse br.XData Is Nothing Then Continue For
                ' Every entity in the support's definition must be a block reference, or
                ' DirectCast throws. Each part's insertion point is moved by the support's
                ' BlockTransform into world coordinates.
                Dim parts = DirectCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)() _
                    .Select(Function(p) Pt(DirectCast(tr.GetObject(p, OpenMode.ForRead), BlockReference).Position.TransformBy(br.BlockTransform)))
                ' Skip(1) drops the first xdata entry. Point3d values go through Pt and all others
                ' through CStr, giving lists that start with "LICAD_OLE", "Hangermark" and the
                ' mark.
                found.Add(Tuple.Create(id.Handle, br.Name, br.XData.AsArray().Skip(1).Select(Function(v) If(TypeOf v.Value Is Point3d, Pt(v.Value), CStr(v.Value))).ToArray(), parts.ToArray()))
            Next
        End Using
        Return found
    End Function

    Private Function Stored(mark As String) As String
        ' The hanger mark, which equals the block name, names the one file kept per support in the
        ' project folder.
        Return IO.Path.Combine(ProjectDir, mark & ".support.txt")
    End Function

    <Fact>
    Public Sub Configuration1BuildsLicadsPartsIntoOneSupportAtThePipeCentre()
        ' With pipe centre 1000,2000,3000 and building point 1000,2000,4500, the part at 10 20 100
        ' lands at 1010,2020,4400 (4500 - 100). The part at -30 0 1500 lands at 970,2000,3000
        ' (4500 - 1500).
        Dim host = Start("620001 10 20 100", "620001 -30 0 1500")
        Try
            Run(host, "L4AL10LICAD1", "1000,2000,3000", "1000,2000,4500")
            Dim s = Supports(host).Single()
            Assert.Equal({"LICAD_OLE", "Hangermark", s.Item2, "PipeCenter", "1000,2000,3000", "ConPt1", "1000,2000,4500"}, s.Item3)
            Assert.Equal({"1010,2020,4400", "970,2000,3000"}, s.Item4)
            ' The first line of the stored file holds the configuration number; command 1 gives
            ' 13.
            Assert.Equal("ConfigurationNumber 13", IO.File.ReadAllLines(Stored(s.Item2))(0))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub Configuration4TakesTwoBuildingPointsAndTheRepeatedCommandKeepsItWithTheChosenVerticalKind()
        Dim host = Start("620001 0 300 0", "620001 0 -300 200")
        Try
            ' The first building point LICAD gets is the one on the -Y side (4200 high): Z counts down from there.
            Dim output = Run(host, "L4AL10LICAD4", "1000,2000,3000", "1000,2300,4000", "1000,1700,4200")
            ' Width 600 is 2300 - 1700. Height 2 = 1200 is 4200 - 3000 for the -Y point, and
            ' Height 1 = 1000 is 4000 - 3000 for the +Y point.
            Assert.Contains("Height 2 = 1200 / Width = 600 / Height 1 = 1000", output)
            Dim s = Supports(host).Single()
            ' Part 0 300 0 goes to Y 2000 + 300 at Z 4200 - 0. Part 0 -300 200 goes to Y 1700 at Z
            ' 4200 - 200 = 4000.
            Assert.Equal({"1000,2300,4200", "1000,1700,4000"}, s.Item4)
            Assert.Equal("ConfigurationNumber 2", IO.File.ReadAllLines(Stored(s.Item2))(0))

            ' The same points at X 5000 go through the general command with the Vertical kind.
            ' Last picks the newer support, whose stored configuration is 32 instead of 2.
            Run(host, "L4AL10LICAD", "Vertical", "5000,2000,3000", "5000,2300,4000", "5000,1700,4200")
            s = Supports(host).Last()
            Assert.Equal("ConfigurationNumber 32", IO.File.ReadAllLines(Stored(s.Item2))(0))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ModRedesignsTheSelectedSupportAndStopsWithoutOne()
        Dim host = Start("620001 0 0 100")
        Try
            Run(host, "L4AL10LICAD1", "1000,2000,3000", "1000,2000,4500")
            Dim old = Supports(host).Single()
            ' Without a selection the command prints the abort message, and the support keeps its
            ' handle, so nothing was replaced.
            Assert.Contains(Res.NoHangerMarkNFoundInXDataCommandAborted, Run(host, "L4AL10LICADmod"))
            Assert.Equal(old.Item1, Supports(host).Single().Item1)

            ' With the support preselected by its hex handle, the command asks only for the new
            ' pipe centre. The result has a new handle but the old block name, and its one part
            ' sits at X,Y 5000,2000; Z is not checked.
            Run(host, "SELECT", old.Item1.ToString("X"), "L4AL10LICADmod", "5000,2000,3000")
            Dim s = Supports(host).Single()
            Assert.NotEqual(old.Item1, s.Item1)
            Assert.Equal(old.Item2, s.Item2)
            Assert.Equal("5000,2000", String.Join(",", s.Item4.Single().Split(","c).Take(2)))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ErasingTheSupportDeletesItInTheLicadProjectThatTheDrawingNames()
        Dim host = Start("620001 0 0 100")
        Try
            Run(host, "L4AL10LICAD1", "1000,2000,3000", "1000,2000,4500")
            Dim s = Supports(host).Single()
            ' Erasing by hex handle reports the deletion in LICAD and removes the stored file.
            Assert.True(IO.File.Exists(Stored(s.Item2)))
            Assert.Contains(Res.SupportDeletedInLICAD, Run(host, "ERASE", s.Item1.ToString("X")))
            Assert.False(IO.File.Exists(Stored(s.Item2)))

            Run(host, "L4AL10LICAD1", "5000,2000,3000", "5000,2000,4500")
            s = Supports(host).Single()
            ' The drawing's project property is pointed at a folder that does not exist. The erase
            ' then reports the missing folder, and the second support's file stays.
            Assert.Contains(Res.ErrorLICADProjectDirectoryDoesnTExist, Run(host, "DWGPROPS", "DRALAVIK_LICAD_V10_PRJ_DIR", ProjectDir & "-gone", "ERASE", s.Item1.ToString("X")))
            Assert.True(IO.File.Exists(Stored(s.Item2)))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub LicadOfAnotherMajorVersionIsRefused()
        Dim host = Start("620001 0 0 100")
        Try
            Environment.SetEnvironmentVariable("LICAD_STANDIN_VERSION", "2.0.0")
            ' The refusal comes before anything is built: there is no support in the drawing and
            ' no file in the project folder.
            Assert.Contains("** Wrong LICAD version (2.0.0) installed (Major version differ)!", Run(host, "L4AL10LICAD1", "1000,2000,3000", "1000,2000,4500"))
            Assert.Empty(Supports(host))
            Assert.Empty(IO.Directory.GetFiles(ProjectDir))
        Finally
            ' Cleared again here so this version never reaches later tests, even when an assertion
            ' fails.
            Environment.SetEnvironmentVariable("LICAD_STANDIN_VERSION", Nothing)
            host.Finish()
        End Try
    End Sub

End Class
