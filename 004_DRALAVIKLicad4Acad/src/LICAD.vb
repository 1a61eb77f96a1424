' Connects AutoCAD to a pipe-support design COM server. CreateSupport opens the dimension database
' and asks the GetInfo delegate for the pipe and connection geometry. RunLicad then hands that
' data through RunLicadOleServer to RunLicadOleServer2020. That method checks the server's version
' and fills its pipe, connection-point and input objects. It hides AutoCAD's main window while the
' server generates the support, then turns each returned part into a positioned solid, erases the
' old support and inserts the new one. The shared Supportdata and PartListData are reset and
' refilled on each run; DelSupport asks the server to delete a support by hanger mark and reports
' its result code.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DRALAVIK.Licad4Acad.TypeDefs
Imports DRALAVIK.Licad4Acad.GlobalFunctions

Imports System.Drawing

Imports FirebirdSql.Data
Imports FirebirdSql.Data.FirebirdClient

Public Class LICAD
    ''' <summary>
    ''' Win32 ShowWindow command that restores a minimised window to its earlier size and place;
    ''' ShowPreviousInstance passes it only when IsIconic reports the window as minimised.
    ''' </summary>
    Const SW_RESTORE As Integer = 9

    ''' <summary>
    ''' Maps this plug-in's configuration number to the number sent to the server as
    ''' ConfigurationNumber. For example, ConfigNo 4 with PipeKind "V" gives 32, and ConfigNo 4 with
    ''' any other PipeKind gives 2. Numbers outside 4–5 (vertical) or 1–5 (horizontal) are logged
    ''' and give 0.
    ''' </summary>
    Protected Shared Function TranslateConfigNo(ConfigNo As Integer, PipeKind As String)
        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                          + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                          + " started")
        ' Only the exact string "V" selects the vertical table; any other value, including "",
        ' falls through to the horizontal table.
        If PipeKind = "V" Then
            If ConfigNo = 5 Then
                Return 35
            ElseIf ConfigNo = 4 Then
                Return 32
            Else
                LogAndPrint(String.Format("Function TranslateConfigNo: Config no out of range Vertical (4 or 5)! ConfigNo = {0}; Return : 0", ConfigNo.ToString))
                Return 0
            End If
        Else
            If ConfigNo = 5 Then
                Return 17
            ElseIf ConfigNo = 4 Then
                Return 2
            ElseIf ConfigNo = 3 Then
                Return 29
            ElseIf ConfigNo = 2 Then
                Return 30
            ElseIf ConfigNo = 1 Then
                Return 13
            Else
                LogAndPrint(String.Format("Function TranslateConfigNo: Config no out of range Horizontal (1 - 5)! ConfigNo = {0}; Return : 0", ConfigNo.ToString))
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Every argument is ByRef so the implementation can fill them as outputs; CreateSupport goes
    ''' on to RunLicad only when the function returns 0.
    ''' </summary>
    Public Delegate Function GetInfoFunction(ByRef ConfigNo As Integer, ByRef PipeCenterPt As Point3d, ByRef SupportOrientation As Vector3d, ByRef ConPt As Point3d, ByRef ConPtNormal As Vector3d, ByRef ConPt2 As Point3d, ByRef ConPt2Normal As Vector3d, ByRef PipeDiameter As Double, ByRef Trapeze2Zoffset As Double, ByRef Width As Double, ByRef PipeKind As String, ByRef sHangerMarkNo As String) As Integer
    ''' <summary>
    ''' The support definition CreateSupport asks: this plug-in's SupportDef.GetInfo, or the one a plug-in start sets
    ''' (the Plant 3D plug-in's, which picks a pipe or support).
    ''' </summary>
    Public Shared GetInfo As GetInfoFunction = AddressOf SupportDef.GetInfo

    Private width As Double
    Private Trapeze2Zoffset As Double
    Private PipeKind As String = ""

    ''' <summary>
    ''' Logs the call and forwards every argument unchanged; RunLicadOleServer in turn forwards to
    ''' RunLicadOleServer2020, where the work is done.
    ''' </summary>
    Protected Shared Sub RunLicad(oid As ObjectId, sHangerMarkNo As String, ConfigNo As Integer, PipeCenter As Point3d, SupportOrientation As Vector3d, ConPoint As Point3d, ConPointNormal As Vector3d, ConPoint2 As Point3d, ConPoint2Normal As Vector3d, PipeDiameter As Double, Trapeze2Zoffset As Double, width As Double, PipeKind As String)
        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                    + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                    + " started")
        RunLicadOleServer(oid, sHangerMarkNo, ConfigNo, PipeCenter, SupportOrientation, ConPoint, ConPointNormal, ConPoint2, ConPoint2Normal, PipeDiameter, Trapeze2Zoffset, width, PipeKind)

    End Sub

    ''' <summary>
    ''' Runs on its own thread, started just before the server generates the support. The 500 ms
    ''' sleep gives the server process time to open its window. Each process whose lower-cased name
    ''' contains the searched text is brought forward, and errors are only logged.
    ''' </summary>
    Private Shared Sub BringLicadWindowToFront()
        Try
            Dim pHndl As IntPtr

            System.Threading.Thread.Sleep(500)

            For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
                If p.ProcessName.ToLower.Contains("licad2010ole") Then
                    pHndl = p.MainWindowHandle
                    ShowPreviousInstance(pHndl)
                End If
            Next


        Catch ex As Exception
            LogAndPrint(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Returns False for a zero handle (a process with no main window) or when a call throws.
    ''' Otherwise it restores a minimised window and then makes it the foreground window.
    ''' </summary>
    Private Shared Function ShowPreviousInstance(ByVal handle As IntPtr) As Boolean
        If handle.ToInt32 <> IntPtr.Zero.ToInt32 Then
            Try
                'Important, restores window if it is minimised
                If IsIconic(handle) Then
                    ShowWindow(handle, SW_RESTORE)
                End If
                SetForegroundWindow(handle)

                Return True

            Catch ex As Exception

                Return False
            End Try
        Else
            Return False
        End If
    End Function


    Protected Shared Sub RunLicadOleServer(OldSupOid As ObjectId, sHangerMarkNo As String, ConfigNo As Integer, PipeCenter As Point3d, SupportOrientation As Vector3d, ConPoint As Point3d, ConPointNormal As Vector3d, ConPoint2 As Point3d, ConPoint2Normal As Vector3d, PipeDiameter As Double, Trapeze2Zoffset As Double, width As Double, PipeKind As String)
        RunLicadOleServer2020(OldSupOid, sHangerMarkNo, ConfigNo, PipeCenter, SupportOrientation, ConPoint, ConPointNormal, ConPoint2, ConPoint2Normal, PipeDiameter, Trapeze2Zoffset, width, PipeKind)
    End Sub
    ''' <summary>
    ''' Steps, in order: check the server version, collect the connection points and hide AutoCAD,
    ''' describe the pipe and support input, and call GenerateSupport. Then it rebuilds each
    ''' returned part as a solid, erases the old support and inserts the new one. Every early Exit
    ''' Sub still passes through the Finally block, which releases the COM objects and shows the
    ''' main window again.
    ''' </summary>
    Protected Shared Sub RunLicadOleServer2020(OldSupOid As ObjectId, sHangerMarkNo As String, ConfigNo As Integer, PipeCenter As Point3d, SupportOrientation As Vector3d, ConPoint As Point3d, ConPointNormal As Vector3d, ConPoint2 As Point3d, ConPoint2Normal As Vector3d, PipeDiameter As Double, Trapeze2Zoffset As Double, width As Double, PipeKind As String)
        Dim oSol As Solid3d = Nothing
        Dim oApp As Object = Nothing
        Dim oConnectionPoints As Object = Nothing
        Dim oPipe As Object = Nothing
        Dim oSupport As Object = Nothing
        Dim oTmpSupport As Object = Nothing
        Dim oPointX As Object = Nothing
        Dim oPart As Object = Nothing
        Dim PartStructure() As L3DfileFuncs.PartStructure
        Dim MinLicadMajorVersion As Double

        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                    + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                    + " started")

        ' Factor that turns millimetres into units of the active drawing; it scales part positions
        ' and the pipe centre before anything is drawn.
        Dim unit As Double = CDbl(UnitConverter.MM2AcadUnits(acApp.DocumentManager.MdiActiveDocument.Database))

        Try
            Dim sLicadVersion As String = ""


            ' The required server version comes from this assembly's own version. The major
            ' numbers must match exactly, and the server's minor number must be at least this
            ' assembly's minor number.
            MinLicadMajorVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major
            Dim MinLicadVersion As String
            MinLicadVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString + "." + Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString


            Try
                ' If the server is not registered, CreateObject throws, and the method stops
                ' before AutoCAD's window is hidden or any drawing data is touched.
                oApp = CreateObject("Licad2020.Application")
            Catch ex As Exception
                ShowExceptionMessage("It seems that LICAD 10 isn't installed! - ABORTING !!!" + vbCrLf _
                                                                + "Please install at least LICAD version " + MinLicadVersion + " to continue" _
                                                                + vbCrLf + vbCrLf + "Creating object ""Licad2020.Application"" causes :", ex)
                Exit Sub
            End Try

            Try

                sLicadVersion = oApp.Version

                ' InStr is 1-based, so for "20.3.1" the first dot is at 3 and Substring(0, 2)
                ' gives "20". The rest is "3.1", cut at its dot to give "3". A version string with
                ' fewer than two dots makes Substring throw, and the catch below then aborts.
                Dim sMajorVersion As String = sLicadVersion.Substring(0, InStr(sLicadVersion, ".") - 1)
                Dim sMinorVersion = sLicadVersion.Substring(sMajorVersion.Length + 1)
                sMinorVersion = sMinorVersion.Substring(0, InStr(sMinorVersion, ".") - 1)

                If Convert.ToInt32(sMajorVersion) <> MinLicadMajorVersion Then
                    Dim sWrongVersion As String = "Wrong LICAD version (" + sLicadVersion + ") installed (Major version differ)!" + vbCrLf _
                                                    + "Please install LICAD version " + Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString + "(at least " + MinLicadVersion + ") to continue"
                    LogAndPrint(sWrongVersion)
                    acApp.ShowAlertDialog(sWrongVersion)
                    Exit Sub
                End If
                ' Example: assembly version 20.4 and server "20.3.1" gives minor 3 < 4, so an
                ' alert is shown and the method exits.
                If Convert.ToInt32(sMinorVersion) < Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor Then
                    Dim sWrongVersion As String = "Wrong LICAD version (" + sLicadVersion + ") installed (Minor version less than " + Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString + " )!" + vbCrLf _
                                                    + "Please install at least LICAD version " + MinLicadVersion + " to continue"
                    LogAndPrint(sWrongVersion)
                    acApp.ShowAlertDialog(sWrongVersion)
                    Exit Sub
                End If

            Catch ex As Exception
                ShowExceptionMessage("LICAD OLE-server version check causes :", ex)
                Exit Sub
            End Try

            Try
                oConnectionPoints = CreateObject("Licad2020.ConnectionPointCollection")
            Catch ex As Exception
                ShowExceptionMessage("Creating object Licad2020.ConnectionPointCollection causes:", ex)
                Exit Sub
            End Try

            ' AutoCAD's window stays hidden while the server works; it is shown again after
            ' GenerateSupport and, on any exit path, in the Finally block.
            acApp.MainWindow.Visible = False

            ' Configuration 4 sends two building connection points, ordered by their position
            ' across the support. Every other configuration sends only ConPoint, and ConPoint2 is
            ' ignored.
            If ConfigNo = 4 Then
                Dim direction As Vector3d = SupportOrientation

                Dim zDir As Vector3d = Vector3d.ZAxis
                ' yDir is the Z axis crossed with the support direction, so SupportOrientation
                ' must not be parallel to Z, or yDir becomes a zero vector.
                Dim yDir As Vector3d = zDir.CrossProduct(direction)

                ' The matrix maps the frame at PipeCenter, with x along the support direction,
                ' onto the world frame, so transformed points are expressed relative to that
                ' support frame.
                Dim acMtx As Matrix3d = Matrix3d.AlignCoordinateSystem(PipeCenter, direction, yDir, zDir, _
                                                                   Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)

                PipeCenter.TransformBy(acMtx)
                Dim tPt1 As Point3d = ConPoint.TransformBy(acMtx)
                Dim tPt2 As Point3d = ConPoint2.TransformBy(acMtx)

                ' The point with the smaller local Y is added first. Example: direction (1,0,0)
                ' gives yDir (0,1,0), so the point with the smaller world Y comes first.
                If tPt1.Y < tPt2.Y Then
                    oConnectionPoints.Add(ConPoint.X, ConPoint.Y, ConPoint.Z)
                    oConnectionPoints.Add(ConPoint2.X, ConPoint2.Y, ConPoint2.Z)
                Else
                    oConnectionPoints.Add(ConPoint2.X, ConPoint2.Y, ConPoint2.Z)
                    oConnectionPoints.Add(ConPoint.X, ConPoint.Y, ConPoint.Z)
                End If
            Else
                oConnectionPoints.Add(ConPoint.X, ConPoint.Y, ConPoint.Z)
            End If

            Dim sLicadDrwNo As String = ""

            ' An unsupported ConfigNo/PipeKind pair gives 0 here, and that 0 is still sent to the
            ' server as the configuration number.
            Dim LiKonfi As Integer = TranslateConfigNo(ConfigNo, PipeKind)

            ' The shared part buffers are emptied so parts from an earlier run cannot remain.
            ' ReDim to -1 gives empty arrays whose UBound is -1, so the first appended part gets
            ' index 0.
            ReDim PartListData(-1)
            ReDim PartStructure(-1)
            Supportdata = Nothing

            Try
                oPipe = CreateObject("Licad2020.Pipe")
            Catch ex As Exception
                ShowExceptionMessage("Creating object Licad2020.Pipe causes:", ex)
                Exit Sub
            End Try

            oPipe.X = PipeCenter.X
            oPipe.Y = PipeCenter.Y
            oPipe.Z = PipeCenter.Z

            ' Frame for a horizontal pipe: x is the support direction, y is Z crossed with x, and
            ' z is x crossed with y. Example: x (1,0,0) gives y (0,1,0) and z (0,0,1).
            Dim xDir1 As Vector3d = SupportOrientation

            Dim zDir1 As Vector3d = Vector3d.ZAxis
            Dim yDir1 As Vector3d = zDir1.CrossProduct(xDir1)
            Dim zDir2 As Vector3d = xDir1.CrossProduct(yDir1)

            ' Vertical pipes use a fixed frame with x along world Z. It is right-handed: (0,0,1)
            ' crossed with (0,1,0) gives (-1,0,0), which is the z given.
            If PipeKind = "V" Then
                oPipe.Orientation.xDir.X = 0
                oPipe.Orientation.xDir.Y = 0
                oPipe.Orientation.xDir.Z = 1

                oPipe.Orientation.yDir.X = 0
                oPipe.Orientation.yDir.Y = 1
                oPipe.Orientation.yDir.Z = 0

                oPipe.Orientation.zDir.X = -1
                oPipe.Orientation.zDir.Y = 0
                oPipe.Orientation.zDir.Z = 0
            Else

                oPipe.Orientation.xDir.X = xDir1.X
                oPipe.Orientation.xDir.Y = xDir1.Y
                oPipe.Orientation.xDir.Z = xDir1.Z
                oPipe.Orientation.yDir.X = yDir1.X
                oPipe.Orientation.yDir.Y = yDir1.Y
                oPipe.Orientation.yDir.Z = yDir1.Z
                oPipe.Orientation.zDir.X = zDir2.X
                oPipe.Orientation.zDir.Y = zDir2.Y
                oPipe.Orientation.zDir.Z = zDir2.Z

            End If

            ' Load, insulation, temperature and movement are left as Nothing; only the centre,
            ' orientation, diameter and the hot-load flag carry values.
            oPipe.Load = Nothing
            oPipe.IsHotLoad = True
            oPipe.Diameter = PipeDiameter
            oPipe.Insulation = Nothing
            oPipe.Temperature = Nothing
            oPipe.Movement.X = Nothing
            oPipe.Movement.Y = Nothing
            oPipe.Movement.Z = Nothing
            Dim sCustomerDrwNo As String = ""
            Dim LicadThread As Threading.Thread
            ' The thread is started and never joined. It runs alongside the blocking
            ' GenerateSupport call so the server's window can come to the front while AutoCAD's is
            ' hidden.
            LicadThread = New Threading.Thread(AddressOf BringLicadWindowToFront)
            LicadThread.Start()
            Try
                oSupport = CreateObject("Licad2020.SupportInputData")
            Catch ex As Exception
                ShowExceptionMessage("Creating object Licad2020.SupportInputData causes:", ex)
                Exit Sub
            End Try

            ' Both drawing numbers are sent as empty strings; the hanger mark, width and offset
            ' come straight from the caller's arguments.
            oSupport.HangerMarkNo = sHangerMarkNo
            oSupport.LicadDrwNo = sLicadDrwNo
            oSupport.CustomerDrwNo = sCustomerDrwNo
            oSupport.ConfigurationNumber = LiKonfi
            oSupport.BuildingConnectionPoints = oConnectionPoints
            oSupport.ProjectID = Nothing
            oSupport.Pipe = oPipe
            oSupport.Trapeze2ZOffset = Trapeze2Zoffset
            oSupport.Width = width
            ' ProjectDirectory reads the drawing's custom property again at this moment, so the
            ' active drawing decides which project the server uses.
            oSupport.ProjectDatabasePath = ProjectDirectory

            Try
                oPointX = CreateObject("Licad2020.Point")
            Catch ex As Exception
                ShowExceptionMessage("Creating object Licad2020.Point causes:", ex)
                Exit Sub
            End Try

            ' The support direction is passed as a server Point object whose coordinates are the
            ' vector's components.
            oPointX.X = SupportOrientation.X
            oPointX.Y = SupportOrientation.Y
            oPointX.Z = SupportOrientation.Z

            oSupport.SupportxDirection = oPointX

            Try
                ' GenerateSupport blocks until the server returns. A thrown exception exits here,
                ' and the Finally block restores AutoCAD's window.
                oTmpSupport = oApp.GenerateSupport(oSupport)
            Catch ex As Exception
                ShowExceptionMessage("Calling Licad.GenerateSupport causes:", ex)
                Exit Sub
            End Try

            ' The main window is shown again before the parts are processed, and the screen is
            ' regenerated.
            acApp.MainWindow.Visible = True
            acApp.UpdateScreen()
            acApp.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()
            acApp.DocumentManager.MdiActiveDocument.Editor.Regen()
            oPipe = Nothing

            ' If the server returns Nothing, nothing is drawn and the old support is not erased.
            If Not (oTmpSupport Is Nothing) Then

                With Supportdata
                    .height = oTmpSupport.Height
                    Dim Breite As Double = 0
                    ' Sums E_Dim over all parts into Breite.
                    For i = 0 To oTmpSupport.PartList.ItemCount - 1
                        oPart = oTmpSupport.PartList.Item(i)
                        Breite = Breite + oPart.E_Dim
                    Next

                    .breiteEingabe = oTmpSupport.width
                    .breiteDB = oTmpSupport.WidthDB
                    .Xcoor = 0
                    .Ycoor = 0
                    .Zcoor = 0
                    .Xangle = 0
                    .Yangle = 0
                    .Zangle = 0
                    .Hangermark = oTmpSupport.HangerMarkNo
                    .LicadDrwNo = oTmpSupport.LicadDrwNo

                    ' The input width and the database width are also copied to the shared
                    ' LiBreiteEing and LiBreiteOrig.
                    LiBreiteEing = .breiteEingabe
                    LiBreiteOrig = .breiteDB
                    Try
                        ' If reading the pipe centre or the connection points fails, a message is
                        ' shown, but part processing still continues.
                        .PipeCenter = New Point3d(oTmpSupport.Pipe.X, oTmpSupport.Pipe.Y, oTmpSupport.Pipe.Z)

                        ' A count of zero gives ReDim(-1), an empty array, and the loop below does
                        ' not run.
                        ReDim .ConnectionPoints(oTmpSupport.BuildingConnectionPoints.ItemCount - 1)
                        LogAndPrint("PipeCenter = " + .PipeCenter.ToString)
                        LogAndPrint("oSupport.BuildingConnectionPoints.ItemCount = " + oTmpSupport.BuildingConnectionPoints.ItemCount.ToString)
                        For i As Integer = 0 To oTmpSupport.BuildingConnectionPoints.ItemCount - 1
                            .ConnectionPoints(i) = New Point3d(oTmpSupport.BuildingConnectionPoints.Item(i).X, oTmpSupport.BuildingConnectionPoints.Item(i).Y, oTmpSupport.BuildingConnectionPoints.Item(i).Z)

                            LogAndPrint("ConnectionPoints(" + i.ToString + ") = " + .ConnectionPoints(i).ToString)
                        Next
                    Catch ex As Exception
                        ShowExceptionMessage("Error during setting pipe center and connection points", ex)
                    End Try

                    ' Fixed column widths keep the logged part list aligned under the header row
                    ' printed next.
                    Dim formatStr As String = "{0,12} {1,3} {2,5} {3,10} {4,8} {5,5} {6,9} {7,9} {8,9} {9,9} {10,5}"
                    LogAndPrint("================================================================================================")
                    LogAndPrint("====                                   part list                                         =======")
                    LogAndPrint("================================================================================================")

                    LogAndPrint(String.Format(formatStr, _
                                                "Typ", "Ori", "Rot90", "Ori_Bottom", "E_DIM", "Pipe", "Width", "Xoff", "Yoff", "zoff", "topCon"))
                    ' Each part is logged and appended to PartListData. A solid is placed in
                    ' PartStructure only if CreateLipart returns geometry. The empty Catch skips
                    ' any part that throws, and the loop goes on with the next one.
                    For i = 0 To oTmpSupport.PartList.ItemCount - 1
                        oPart = oTmpSupport.PartList.Item(i)
                        Try
                            LiDreh90 = oPart.L3D_DREH90
                            LiKipp = oPart.L3D_KIPP

                            LiEMass = oPart.E_Dim
                            LiRohrDM = oPart.L3D_ROHR
                            LiBreiteArtikel = oPart.L3D_BRT

                            ' Grows the array by one each time; the first part lands at index 0
                            ' because the array started empty.
                            ReDim Preserve PartListData(UBound(PartListData) + 1)
                            With PartListData(UBound(PartListData))
                                .typ = oPart.OrderPartNo
                                .Rot90 = LiDreh90 'Kipp oder Drehung um 90Grad
                                .Ori = oPart.L3D_KIPP
                                .E_DIM = LiEMass
                                .pipe = LiRohrDM
                                .width = LiBreiteArtikel
                                LogAndPrint(String.Format(formatStr, _
                                                          .typ, .Ori, .Rot90, .Ori_Bottom, .E_DIM, .pipe, .width, oPart.L3D_X, oPart.L3D_Y, oPart.L3D_Z, .topCon))

                                'Modelldaten
                                oSol = LiPart.CreateLipart(oPart.PartNo)

                                ' A part without geometry stays in PartListData and is reported,
                                ' but gets no PartStructure entry, so it is not drawn.
                                If oSol Is Nothing Then
                                    Dim sTmp As String = String.Format(My.Resources.No_geometry_elements_returned_from_function_CreateLiPart_for_type_no_0, oPart.PartNo)
                                    LogAndPrint(sTmp)
                                    MsgBox(sTmp)
                                Else
                                    ReDim Preserve PartStructure(UBound(PartStructure) + 1)
                                    With PartStructure(UBound(PartStructure))
                                        .Obj = oSol
                                        .Dreh90 = (oPart.L3D_DREH90 = 1)
                                        .Kipp = (oPart.L3D_KIPP = 1)
                                        ' The server's Z is measured down from the support top, so
                                        ' the drawing Z is height minus L3D_Z. Example: height
                                        ' 1000, L3D_Z 200, E_DIM 50 gives 750·unit for an untilted
                                        ' part whose order number starts with 35, 60 or 61, and
                                        ' 800·unit for any other part.
                                        If (Left(oPart.OrderPartNo, 2) = "35" Or Left(oPart.OrderPartNo, 2) = "60" Or Left(oPart.OrderPartNo, 2) = "61") And Not .Kipp Then
                                            .Pos = New Point3d(oPart.L3D_X * unit, oPart.L3D_Y * unit, (Supportdata.height - oPart.L3D_Z - oPart.E_DIM) * unit)
                                        Else
                                            .Pos = New Point3d(oPart.L3D_X * unit, oPart.L3D_Y * unit, (Supportdata.height - oPart.L3D_Z) * unit)
                                        End If
                                    End With
                                End If

                            End With

                        Catch
                        End Try
                    Next


                    ' If the angle calculation throws, angle keeps its default 0 and the support
                    ' is inserted unrotated.
                    Dim angle As Double
                    Try
                        Dim vDir As Vector3d = New Vector3d(SupportOrientation.X, SupportOrientation.Y, 0)

                        ' The angle is in degrees from the X axis, counter-clockwise about Z from 0
                        ' to 360, so (0,1,0) gives 90 and (0,-1,0) gives 270. The Z component is
                        ' dropped first.
                        angle = Vector3d.XAxis.GetAngleTo(vDir, Vector3d.ZAxis) * (180 / Math.PI)
                    Catch ex As Exception
                    End Try




                    'Old Support deletion
                    If OldSupOid <> Nothing Then
                        ' The old support (a block reference, or a Plant 3D support shown by its symbol
                        ' block) and its block definition are erased together in one transaction. Any
                        ' failure here is swallowed, and the new support is still added.
                        Try
                            ' The transaction is opened before the document lock. If anything
                            ' throws before Commit, the uncommitted transaction is disposed and
                            ' both erasures are rolled back.
                            Using tr As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                                Using dlock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acApp.DocumentManager.MdiActiveDocument.LockDocument
                                    Dim br As Entity = DirectCast(tr.GetObject(OldSupOid, OpenMode.ForRead), Entity)
                                    ' A BlockReference gives its BlockTableRecord. Any other
                                    ' entity is queried late-bound for SymbolId, so an entity
                                    ' without that member throws and nothing is erased.
                                    Dim bt As BlockTableRecord = DirectCast(tr.GetObject(If(TypeOf br Is BlockReference, DirectCast(br, BlockReference).BlockTableRecord, CObj(br).SymbolId), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTableRecord)
                                    ' Both objects were opened for read, so each is upgraded to
                                    ' write before Erase.
                                    br.UpgradeOpen()
                                    br.Erase()
                                    bt.UpgradeOpen()
                                    bt.Erase()
                                    tr.Commit()
                                End Using
                            End Using

                        Catch ex As Exception
                        End Try
                    End If

                    ' The new parts are grouped under the server's hanger mark. The pipe centre is
                    ' scaled from millimetres about the origin to match the part positions, and
                    ' the support is rotated by angle.
                    BlockGroup_Utils.AddEntitiesAsSupport(acApp.DocumentManager.MdiActiveDocument.Database, oTmpSupport.HangerMarkNo, PartStructure, PipeCenter.ScaleBy(unit, Point3d.Origin), angle, "LICAD_OLE")

                End With
            End If

        Finally
            ' Each call sets the variable to Nothing through ByRef, so releasing an object that is
            ' already Nothing does nothing.
            MyReleaseComObject(oApp)
            MyReleaseComObject(oConnectionPoints)
            MyReleaseComObject(oPipe)
            MyReleaseComObject(oTmpSupport)
            MyReleaseComObject(oPart)
            MyReleaseComObject(oTmpSupport)

            ' Runs on every exit, including early aborts, so AutoCAD's main window is never left
            ' hidden.
            acApp.MainWindow.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Releases one reference to a COM object and ignores any failure. It always sets the caller's
    ''' variable to Nothing, so the same variable can be passed again without effect.
    ''' </summary>
    Private Shared Sub MyReleaseComObject(ByRef Obj As Object)
        Try
            If Not Obj Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Obj)
            End If
        Catch ex As Exception

        End Try
        Obj = Nothing
    End Sub


    Private Shared Function GetCurrentLicadProjectDirectory4CurrentDwg() As String
        'Returns LICAD project directory as specified within a custom drawing property. 
        'If this custom drawing property isn't present returns an empty string. 


        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                    + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                    + " started")

        ' Custom drawing properties are enumerated as key/value pairs; Reset starts from the first
        ' entry.
        Dim props As System.Collections.IDictionaryEnumerator = acApp.DocumentManager.MdiActiveDocument.Database.SummaryInfo.CustomProperties
        props.Reset()
        While props.MoveNext()
            ' The key is upper-cased before the comparison, so any casing of the property name
            ' matches, and the first match is returned.
            If props.Key.ToUpper = "DRALAVIK_LICAD_V10_PRJ_DIR" Then
                Return CStr(props.Value)
            End If
        End While

        Return ""
    End Function

    ''' <summary>
    ''' Logs the call and returns the drawing's project directory, which is empty when the property
    ''' is absent.
    ''' </summary>
    Private Shared Function GetCurrentLicadProjectDirectory() As String

        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                    + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                    + " started")

        Return GetCurrentLicadProjectDirectory4CurrentDwg()

    End Function

    <Runtime.InteropServices.DllImport("user32", setlasterror:=True, charset:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function IsIconic(ByVal hWnd As IntPtr) As Boolean
    End Function

    <Runtime.InteropServices.DllImport("user32", setlasterror:=True, charset:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As Long
    End Function

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, setlasterror:=True)> _
    Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Computed on every access, so it always reflects the drawing active at that moment, and each
    ''' read is logged.
    ''' </summary>
    Public Shared ReadOnly Property ProjectDirectory() As String
        Get
            LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                  + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                  + " started")
            Return GetCurrentLicadProjectDirectory()
        End Get
    End Property
    ''' <summary>
    ''' Entry point for placing a support. It clears the shared buffers and requires the dimension
    ''' database to be available. It then asks GetInfo for the geometry and runs the server only
    ''' when GetInfo returns 0. ConfigNo is ByRef, so a value changed by GetInfo reaches both
    ''' RunLicad and the caller.
    ''' </summary>
    Public Shared Function CreateSupport(ByRef ConfigNo As Integer) As Integer
        LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName _
                    + "." + System.Reflection.MethodBase.GetCurrentMethod().Name _
                    + " started")
        Try

            Dim varEnts(0) As Entity
            Dim sHangerMarkNo As String
            Dim Position As Point3d
            Dim Orientation As Vector3d
            Dim ConPoint As Point3d
            Dim ConPointNormal As Vector3d
            Dim ConPoint2 As Point3d
            Dim ConPoint2Normal As Vector3d
            Dim PipeDiameter As Double
            Dim Trapeze2ZOffset As Double
            Dim dWidth As Double
            Dim sPipeKind As String
            Dim PartStructure() As L3DfileFuncs.PartStructure

            sHangerMarkNo = ""
            ReDim PartListData(-1)
            ReDim PartStructure(-1)
            Supportdata = Nothing

            ' Any nonzero Dbok makes the method stop with a message before the database is opened;
            ' the Finally block still runs on this path.
            If GlobalDbVar.DimDataDb.Dbok <> 0 Then
                MsgBox(My.Resources.CanTOpenTheDatabaseExitingFunction)
                Return 0
            End If

            ' Opened here and closed in the Finally block, so the database stays open for the
            ' whole GetInfo and server call.
            GlobalDbVar.DimDataDb.DBopen()
            sPipeKind = ""
            LogAndPrint("Get Position of Support from AutoCAD")
            'Get Position from Autocad Supportsymbol
            If GetInfo(ConfigNo, Position, Orientation, ConPoint, ConPointNormal, ConPoint2, ConPoint2Normal, PipeDiameter, Trapeze2ZOffset, dWidth, sPipeKind, sHangerMarkNo).Equals(0) Then
                ' The support to replace is taken from the shared SelectedSupportOid, not from
                ' GetInfo's outputs.
                RunLicad(SelectedSupportOid, sHangerMarkNo, ConfigNo, Position, Orientation, ConPoint, ConPointNormal, ConPoint2, ConPoint2Normal, PipeDiameter, Trapeze2ZOffset, dWidth, sPipeKind)

            End If


        Catch ex As Exception
            ShowExceptionMessage(ex)
        Finally
            GlobalDbVar.DimDataDb.DBclose()
        End Try

    End Function
    ''' <summary>
    ''' Asks the server to delete the support with this hanger mark from the drawing's project. It
    ''' writes one message per known result code and returns the code.
    ''' </summary>
    Public Shared Function DelSupport(sHangerMarkNo As String) As Integer

        Dim oApp As Object = Nothing
        ' Stays -9999 if creating the COM object or calling DeleteSupport throws, so callers can
        ' tell that case from any code the server returned.
        Dim rCode As Integer = -9999
        With acApp.DocumentManager.MdiActiveDocument.Editor
            Try
                oApp = CreateObject("licad2010.Application")

                ' The second argument is passed as an empty string, and the project comes from the
                ' active drawing's custom property.
                rCode = oApp.DeleteSupport(sHangerMarkNo, "", ProjectDirectory)
                ' 0 means deleted and 1 means the support was not found; negative codes are
                ' errors, and any code not listed gets the generic message with its value.
                Select Case rCode
                    Case 0
                        .WriteMessage(ControlChars.CrLf + My.Resources.SupportDeletedInLICAD)
                    Case 1
                        .WriteMessage(ControlChars.CrLf + My.Resources.WarningSupportDoesnTExistInTheLICADProject)
                    Case -1
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorLICADProjectDirectoryDoesnTExist)
                    Case -2
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorLICADProjectDirectoryNotSpecified)
                    Case -3
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorLICADDrawingNumberNotSpecified)
                    Case -4
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorLICADDrawingNumberHasWrongFormat)
                    Case -94
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorFileKonstz8DbDoesnTExistInLICADProjec)
                    Case -95
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorFileKonstr8DbDoesnTExistInLICADProjec)
                    Case -96
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorFileKonbtl8DbDoesnTExistInLICADProjec)
                    Case -97
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorFileKonetr8DbDoesnTExistInLICADProjec)
                    Case -98
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorCheckIfSupportExistFailed)
                    Case -99
                        .WriteMessage(ControlChars.CrLf + My.Resources.ErrorDuringDeletionOfSupportInLICAD)
                    Case Else
                        .WriteMessage(ControlChars.CrLf + System.String.Format(My.Resources.UnknownErrorX0Occured, rCode.ToString))
                End Select


            Catch ex As Exception
                ShowExceptionMessage(ex)
            Finally
                MyReleaseComObject(oApp)
            End Try

        End With

        Return rCode

    End Function

End Class
