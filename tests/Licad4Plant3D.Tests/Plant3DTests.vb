Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.ProcessPower.PnP3dObjects
Imports Res = DRALAVIK.Licad4Plant3D.My.Resources.Resources

''' <summary>
''' The Plant 3D plug-in in the host with the Plant 3D stand-in: its start, the project check of its commands, a support
''' on a picked pipe (L4PL10LICAD1), such a support turned into a Plant support (PLANTSUPPORT) that LICAD redesigns and ERASE
''' deletes, and the L3D import in a project drawing.
''' </summary>
Public Class Plant3DTests

    Private ReadOnly ProjectDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(TestHost.SettingsHome, "plant-project")).FullName

    ''' <summary>Loads the Plant 3D plug-in (beside the Acad plug-in that TestHost names).</summary>
    Private Shared Function Start() As AcadHost.HostSession
        Dim host As New AcadHost.HostSession()
        host.Start(IO.Path.Combine(IO.Path.GetDirectoryName(TestHost.PluginPath), "DRALAVIKLicad4Plant3D.dll"))
        Return host
    End Function

    ''' <summary>Runs the lines; no box may open.</summary>
    Private Shared Function Run(host As AcadHost.HostSession, ParamArray lines As String()) As String
        Dim output As String = Nothing
        Assert.Empty(TestHost.AnswerBoxes(Sub() output = host.Execute(lines)))
        Return output
    End Function

    Private Shared Function ModelSpace(host As AcadHost.HostSession, tr As Transaction) As BlockTableRecord
        Dim bt = DirectCast(tr.GetObject(host.Database.BlockTableId, OpenMode.ForRead), BlockTable)
        Return DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
    End Function

    ''' <summary>The hex handle of the one entity of that type in model space.</summary>
    Private Shared Function HandleOf(Of T As Entity)(host As AcadHost.HostSession) As String
        Using tr As Transaction = host.Database.TransactionManager.StartTransaction()
            Return ModelSpace(host, tr).Cast(Of ObjectId)().Single(Function(id) TypeOf tr.GetObject(id, OpenMode.ForRead) Is T).Handle.ToString("X")
        End Using
    End Function

    ''' <summary>Loads the plug-in with LICAD's part list and its catalogue row; the project drawing holds a pipe and names
    ''' the LICAD project folder.</summary>
    Private Function StartOnPipe() As AcadHost.HostSession
        Dim partList = IO.Path.Combine(TestHost.SettingsHome, "plant-partlist.txt")
        IO.File.WriteAllLines(partList, {"PartNo X Y Z", "620001 0 0 100"})
        Environment.SetEnvironmentVariable("LICAD_STANDIN_PARTLIST", partList)
        TestCatalog.Clear("TYP62")
        TestCatalog.Insert("TYP62", "TypNr", "620001", "a", 20, "B", 100, "x", 20)
        Dim host = Start()
        Run(host, "PLANTPROJECT", ProjectDir, "PLANTDWG", "PIPE", "0,0,3000", "10000,0,3000", "200", "DWGPROPS", "DRALAVIK_LICAD_V10_PRJ_DIR", ProjectDir)
        Return host
    End Function

    ''' <summary>A support designed on the pipe (building point 1500 above it) and made a Plant support of that class; returns
    ''' its hanger mark.</summary>
    Private Shared Function PlantSupport(host As AcadHost.HostSession, supportClass As String) As String
        Run(host, "L4PL10LICAD1", HandleOf(Of Pipe)(host), "4000,500,3100", "4000,0,4500")
        Dim mark = Blocks(host)(0).Split(" "c)(0)
        Run(host, "PLANTSUPPORT", HandleOf(Of BlockReference)(host), HandleOf(Of Pipe)(host), supportClass)
        Return mark
    End Function

    ''' <summary>The block references in model space as "name x,y,z", and the world positions of their parts; a Plant support
    ''' as its class.</summary>
    Private Shared Function Blocks(host As AcadHost.HostSession) As List(Of String)
        Dim found As New List(Of String)
        Using tr As Transaction = host.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In ModelSpace(host, tr)
                If TypeOf tr.GetObject(id, OpenMode.ForRead) Is Support Then found.Add(tr.GetObject(id, OpenMode.ForRead).GetType().Name)
                Dim br = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If br Is Nothing Then Continue For
                found.Add(br.Name & " " & Pt(br.Position))
                For Each p As ObjectId In DirectCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    Dim part = TryCast(tr.GetObject(p, OpenMode.ForRead), BlockReference)
                    If part IsNot Nothing Then found.Add("  " & Pt(part.Position.TransformBy(br.BlockTransform)))
                Next
            Next
        End Using
        Return found
    End Function

    <Fact>
    Public Sub LoadingThePlugInStartsThePlant3DPartWithItsCommands()
        Dim host = Start()
        Try
            Assert.IsType(Of DRALAVIK.Licad4Plant3D.Licad4Plant3DApp)(host.ExtensionApplication)
            Assert.Equal({"-L4PL10L3DIMP", "L4PL10L3DIMP", "L4PL10LICAD", "L4PL10LICAD1", "L4PL10LICAD2", "L4PL10LICAD3", "L4PL10LICAD4",
                          "L4PL10LICAD5", "L4PL10LICADMOD", "L4PL10PART", "L4PL10SET"}, host.CommandNames.Select(Function(n) n.ToUpperInvariant()).OrderBy(Function(n) n, StringComparer.Ordinal))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ACommandOutsideTheProjectIsRefused()
        Dim host = Start()
        Try
            Assert.Contains(Res.Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT, Run(host, "L4PL10LICAD1"))
            ' A project is open, but this drawing is not part of it: no pipe prompt, no path prompt.
            Dim output = Run(host, "PLANTPROJECT", ProjectDir, "L4PL10LICAD1", "-L4PL10L3DIMP")
            Assert.Equal(2, output.Split({Res.Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT}, StringSplitOptions.None).Length - 1)
            Assert.DoesNotContain("straight pipe", output)
            Assert.DoesNotContain(Res.EnterCompleteL3DFilePath, output)
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub Licad1OnAPickedPipeSendsItsDiameterAndPutsTheSupportOnItsCentreLine()
        Dim host = StartOnPipe()
        Try
            ' The picked point lies beside the pipe: the support sits on the pipe's axis below the building point.
            Run(host, "L4PL10LICAD1", HandleOf(Of Pipe)(host), "4000,500,3100", "4000,0,4500")
            Dim found = Blocks(host)
            Dim mark = found(0).Split(" "c)(0)
            Assert.StartsWith("Licad4Plant3D_", mark)
            Assert.Equal({mark & " 4000,0,3000", "  4000,0,4400"}, found)
            Assert.Equal({"ConfigurationNumber 13", "PipeDiameter 200"}, IO.File.ReadAllLines(IO.Path.Combine(ProjectDir, mark & ".support.txt")).Take(2))

            ' On a pipe that runs towards -Y, LICAD's X (along the pipe) is -Y and its Y (Z cross X) is +X.
            IO.File.WriteAllLines(Environment.GetEnvironmentVariable("LICAD_STANDIN_PARTLIST"), {"PartNo X Y Z", "620001 10 20 100"})
            Run(host, "ERASE", HandleOf(Of Pipe)(host), "PIPE", "0,10000,3000", "0,0,3000", "200")
            Run(host, "L4PL10LICAD1", HandleOf(Of Pipe)(host), "500,4000,3100", "0,4000,4500")
            Assert.Equal({"  20,3990,4400"}, Blocks(host).Skip(3))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ModRedesignsTheDralavikSupportInItsPlace()
        Dim host = StartOnPipe()
        Try
            Dim mark = PlantSupport(host, "DRALAVIK_Support")
            Dim output = Run(host, "L4PL10LICADmod", HandleOf(Of Support)(host), HandleOf(Of Pipe)(host), "Yes", "6000,0,3000")
            Assert.Equal({mark & " 6000,0,3000", "  6000,0,5900"}, Blocks(host))
            Assert.DoesNotContain("Block with Name", output)
        Finally
            host.Finish()
        End Try
    End Sub

    ''' <summary>"Yes" runs the jigs on the support's pipe; "No" sends LICAD the points stored with the support, with no jig.</summary>
    <Fact>
    Public Sub ASelectedSupportGivesItsPipeAndMarkAndOnNoItsStoredPoints()
        Dim host = StartOnPipe()
        Try
            Dim mark = PlantSupport(host, "DRALAVIK_Support")
            Run(host, "SELECT", HandleOf(Of Support)(host), "L4PL10LICAD1", "Yes", "6000,0,3000", "6000,0,5000")
            Assert.Equal({mark & " 6000,0,3000", "  6000,0,4900"}, Blocks(host))
            Run(host, "PLANTSUPPORT", HandleOf(Of BlockReference)(host), HandleOf(Of Pipe)(host), "DRALAVIK_Support")
            Run(host, "SELECT", HandleOf(Of Support)(host), "L4PL10LICAD1", "No")
            Assert.Equal({mark & " 6000,0,3000", "  6000,0,4900"}, Blocks(host))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ErasingTheDralavikSupportDeletesItInTheLicadProject()
        Dim host = StartOnPipe()
        Try
            Dim stored = IO.Path.Combine(ProjectDir, PlantSupport(host, "DRALAVIK_Support") & ".support.txt")
            Assert.True(IO.File.Exists(stored))
            Assert.Contains(Res.SupportDeletedInLICAD, Run(host, "ERASE", HandleOf(Of Support)(host)))
            Assert.False(IO.File.Exists(stored))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ModRefusesASupportBlockAndASupportOfAnotherClass()
        Dim host = StartOnPipe()
        Try
            Run(host, "L4PL10LICAD1", HandleOf(Of Pipe)(host), "4000,500,3100", "4000,0,4500")
            Assert.Contains(Res.SelectedObjectIsNotSupportCommandAborted, Run(host, "L4PL10LICADmod", HandleOf(Of BlockReference)(host)))
            Run(host, "PLANTSUPPORT", HandleOf(Of BlockReference)(host), HandleOf(Of Pipe)(host), "Support")
            Assert.Contains(Res.SelectedObjectIsNotDRALAVIKSupportCommandAbo, Run(host, "L4PL10LICADmod", HandleOf(Of Support)(host)))
            Assert.Equal({"Support"}, Blocks(host))
        Finally
            host.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub TypedL3dPathImportsTheSupportInAProjectDrawing()
        TestCatalog.Clear("TYP62")
        TestCatalog.Insert("TYP62", "TypNr", "621234", "a", 12, "B", 100, "x", 20)
        Dim file = IO.Path.Combine(ProjectDir, "HM 002.l3d")
        IO.File.WriteAllLines(file, {
            "Height B-EG B-DB X-Coordinate    Angle   Y-Coordinate    Angle   Z-Coordinate    Angle   Hanger-mark",
            "6000 800 800 10000 0 5000 0 3000 0 HM-002",
            "Type    Ori Rot90 Ori_Bottom E_DIM Pipe Width X-Value Y-Value Z-Value Top-Con No  Qty Weight   Material Description      Dimension",
            "621234  0   0     0          0     0    0     0       0       100     0       1   1   0.50     S235     Bolt             M12x100"})
        Dim host = Start()
        Try
            Run(host, "PLANTPROJECT", ProjectDir, "PLANTDWG", "-L4PL10L3DIMP", file)
            Assert.Equal({"HM_002 10000,5000,3000", "  10000,5000,8900"}, Blocks(host))
        Finally
            host.Finish()
        End Try
    End Sub

End Class
