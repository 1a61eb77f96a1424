Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Imports DRALAVIK.Licad4Acad.xDataFuncs
Imports DRALAVIK.Licad4Acad.UnitConverter


Friend Module BlockGroup_Utils

#Region "Add Entity to Modelspace at defined Position"
    Public Sub AddEntityToModelSpace(ByVal db As Database, ByVal CurEntity As Entity, ByVal InsertPoint As Vector3d)
        AddEntityToModelSpace(db, CurEntity, InsertPoint.X, InsertPoint.Y, InsertPoint.Z)
    End Sub

    Public Sub AddEntityToModelSpace(ByVal db As Database, ByVal CurEntity As Entity, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Dim tr As Transaction = db.TransactionManager.StartTransaction()
        Dim bt As BlockTable = Nothing
        'lock the document
        Try
            ' Open the Block table for read
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' Writing to model space from outside a command needs the document lock.
            Using Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                ' Open the Block table record Model space for write
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim block As Entity = internal_MakePartBlock(CurEntity, db, tr)
                ' The coordinates come in drawing units (the picked point, or the origin).
                MoveObject(block, x, y, z)
                btr.AppendEntity(block)
                'Tell the transcation about the new block
                tr.AddNewlyCreatedDBObject(block, True)
                tr.Commit()
                ' The source entity is released on success and on failure alike. Callers must
                ' not use it after this call.
                CurEntity.Dispose()
                block.Dispose()
            End Using
        Catch ex As Exception
            tr.Abort()
            ShowExceptionMessage(ex)
            CurEntity.Dispose()
        End Try
    End Sub
#End Region

#Region "AddEntitiesAsSupport"
    Public Sub AddEntitiesAsSupport(ByVal db As Database, ByVal SupportName As String, ByVal SupportParts() As L3DfileFuncs.PartStructure, ByVal InsertPosition As Point3d, ByVal RotZangle As Double, ByVal SupportGeneratedBy As String)
        LogAndPrint(" Sub AddEntitiesAsSupport ")
        AddEntitiesAsSupportBlock(db, SupportName, SupportParts, InsertPosition, RotZangle, SupportGeneratedBy)
    End Sub
#End Region

#Region "AddEntitiesAsSupportBlock"
    Private Sub AddEntitiesAsSupportBlock(ByVal db As Database, ByVal BlockName As String, ByVal Parts() As L3DfileFuncs.PartStructure, ByVal InsertPosition As Point3d, ByVal Zangle As Double, ByVal SupportGeneratedBy As String)
        ' Add an anonymous block to the Blocks table.
        LogAndPrint(" Sub AddEntitiesAsSupportBlock (1)")
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Try
                ' Create a new anonymous block table record and add PartEntities to it.
                Using btr As BlockTableRecord = New BlockTableRecord()

                    ' The name is used as given and is not passed through MakeBlockNameValid.
                    btr.Name = BlockName
                    btr.Origin = Point3d.Origin

                    For Each Part As L3DfileFuncs.PartStructure In Parts
                        ' Each part is turned into a block reference, or into plain geometry
                        ' if part blocks are off, and is then positioned before it is
                        ' appended.
                        Dim PartEntity As Entity = MakePartBlock(Part, db, tr)
                        btr.AppendEntity(PartEntity)
                    Next

                    ' Save Xdata
                    btr.XData = XdataForDralavikSupport(SupportGeneratedBy)

                    ' Open the Blocks table for write.
                    Using bt As BlockTable = tr.GetObject(db.BlockTableId,
                        OpenMode.ForWrite)
                        ' Add the new anonymous block table record 
                        ' to the Blocks table.

                        ' PROOF, THAT NO ANONYMOUS BLOCKS EXISTS FIRSTLY 
                        '------------------------------------------------
                        'https://www.autodesk.com/techpubs/area/adn/default.asp?size=smallsysreq&fRn=ObjARX_Dev_Guide_for_ObjARX_SW_1156&rLbl=&rUrl=ObjARX_Dev_Guide_MSDN_v14.pdf#page=71
                        'https://forums.autodesk.com/t5/NET/Opening-a-dwg-file-and-searching-for-blocks/td-p/4033549 (von Autodesk)

                        For Each objid As ObjectId In bt
                            ' Erased records are opened as well, so a name still held by an
                            ' erased definition is also reported.
                            Using btr2 As BlockTableRecord = tr.GetObject(objid, OpenMode.ForRead, True, True)
                                ' This check only warns. The add below still runs, and if it
                                ' throws, the catch aborts the whole support.
                                If btr2.Name = BlockName Then
                                    If btr2.IsErased Then
                                        ShowAlertDialog(String.Format("Erased Block with Name '{0}' found !", BlockName))
                                    Else
                                        ShowAlertDialog(String.Format("Block with Name '{0}' found !", BlockName))
                                    End If
                                End If
                            End Using
                        Next

                        Dim btrId As ObjectId = bt.Add(btr)

                        tr.AddNewlyCreatedDBObject(btr, True)

                        ' GetObject Calls to open Faceteers and Profiles are not good, but anyway Dispose all Parts here.
                        For Each Part As L3DfileFuncs.PartStructure In Parts
                            ' The part entities have been handed over to the database by this
                            ' point, either inside a part definition or appended to this
                            ' block, so only the wrappers are released.
                            Part.Obj.Dispose()
                        Next

                        ' Add a block reference to the anonymous block to the model space.
                        Using br As BlockReference = New BlockReference(New Point3d(InsertPosition.X, InsertPosition.Y, InsertPosition.Z), btrId)
                            ' Transform the block reference as needed.
                            br.TransformBy(Matrix3d.Rotation(Zangle * Math.PI / 180, Vector3d.ZAxis, InsertPosition))

                            ' An empty setting leaves the layer of the reference untouched. A
                            ' layer that cannot be set is only logged, and the insert goes on.
                            If My.LicadAcadPlugInSettings.Layer_Support <> "" Then
                                Try
                                    br.Layer = My.LicadAcadPlugInSettings.Layer_Support
                                Catch ex As Exception
                                    LogAndPrint("Layer of block reference can't be set !" & vbLf & ex.Message & vbLf & ex.ToString)
                                End Try
                            End If

                            ' Save Xdata
                            br.XData = XdataForDralavikSupport(SupportGeneratedBy)

                            Using btr2 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                ' Write the anonymous block reference to the model space
                                btr2.AppendEntity(br)
                            End Using

                            tr.AddNewlyCreatedDBObject(br, True)
                        End Using
                    End Using

                    LogAndPrint(" Sub AddEntitiesAsSupportBlock (2)")
                    ' Nothing is kept unless every part, the definition and the reference all
                    ' succeed.
                    tr.Commit()
                End Using
            Catch ex As Exception
                tr.Abort()
                LogAndPrint(" Sub AddEntitiesAsSupportBlock (3)")
                ShowExceptionMessage(ex)
            End Try
        End Using
    End Sub
#End Region

    Public Function internal_MakePartBlock(ByVal Part As Entity, ByVal db As Database, ByVal tr As Transaction) As Entity

        ' Analyse XDATA and make a Block out of XDATA Information
        '     using btr2...
        '     BTR.XDATA
        '     PersistBlockReferenceDefinition (Scope, BTR, XDATA)
        LogAndPrint("Function MakePartBlock (b) (1)")

        ' Both conditions are always evaluated, because the operator is Or. Without the
        ' PartAsBlock setting, or without xdata, the entity is returned unchanged and goes
        ' into the drawing as loose geometry.
        If Not My.LicadAcadPlugInSettings.PartAsBlock Or (Part.XData Is Nothing) Then

            Return Part

        Else
            ' 20200814 PART TO BLOCK
            Try
                ' Determine the name of the BlockTableRecord which shall be created and determine the insert point
                ' Determine the datas of the part from XDATA
                ' PartNo, L-Dimension or E-Dimension

                Dim xdataenum As ResultBufferEnumerator = Part.XData.GetEnumerator
                Dim PartNo As String = ""
                Dim Edim As Double = 0
                Dim Ldim As Double = 0
                Dim BlockPos As Double = 0
                Dim BlockTableRecordName As String = ""

                ' Each key is a 1000 (string) entry, and its value is the entry right after
                ' it, which MoveNext reads. Keys that don't match are skipped. A key that is
                ' absent leaves its default: "" for PartNo and 0 for the dimensions, so that
                ' suffix is left out of the name.
                Do While xdataenum.MoveNext
                    If xdataenum.Current.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If xdataenum.Current.Value = "PartNo" Then
                            xdataenum.MoveNext()
                            PartNo = xdataenum.Current.Value
                        ElseIf xdataenum.Current.Value = "Edim" Then
                            xdataenum.MoveNext()
                            ' Negative values are stored as positive, so -150 and 150 share
                            ' one block name.
                            Edim = Math.Abs(xdataenum.Current.Value)
                        ElseIf xdataenum.Current.Value = "Ldim" Then
                            xdataenum.MoveNext()
                            Ldim = Math.Abs(xdataenum.Current.Value)
                        ElseIf xdataenum.Current.Value = "BlockPos" Then
                            xdataenum.MoveNext()
                            BlockPos = Math.Abs(xdataenum.Current.Value)

                        End If
                    End If
                Loop

                ' The part block name is built from the xdata values, for example PartNo
                ' "A-1", Edim 150 and Ldim 2.5 give "DRALAVIK_A-1_E150_L2.5".
                ' MakeBlockNameValid then turns this into "DRALAVIK_A_1_E150_L2_5". Edim and
                ' Ldim are written with Double.ToString in the current culture, so the decimal
                ' separator depends on the machine, and either separator becomes "_".
                BlockTableRecordName = "DRALAVIK_" & PartNo
                If Edim <> 0 Then
                    BlockTableRecordName += "_E" + Edim.ToString
                End If
                If Ldim <> 0 Then
                    BlockTableRecordName += "_L" + Ldim.ToString
                End If
                If BlockPos <> 0 Then
                    BlockTableRecordName += "_BP" + BlockPos.ToString
                End If

                MakeBlockNameValid(BlockTableRecordName)

                ' Open the Block table for write
                Using bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)

                    Dim btrId As ObjectId

                    ' Determine the Blocktablerecord
                    If Not (bt.Has(BlockTableRecordName)) Then
                        ' New Blocktablerecord
                        Using btr As BlockTableRecord = New BlockTableRecord()
                            btr.Name = BlockTableRecordName
                            btr.Origin = Point3d.Origin

                            Try
                                ' The geometry inside the definition goes on layer 0, so it is
                                ' drawn with the properties of the reference's layer.
                                Part.Layer = "0"
                            Catch ex As Exception
                                LogAndPrint("Layer of part can't be set !" & vbLf & ex.Message & vbLf & ex.ToString)
                            End Try
                            ' The definition keeps the part's xdata, because a later insert
                            ' under the same name is only accepted when IsBlockDralavikPart
                            ' finds the DRALAVIK_PART app name in it.
                            btr.XData = Part.XData
                            btr.AppendEntity(Part)
                            btrId = bt.Add(btr)
                            tr.AddNewlyCreatedDBObject(btr, True)
                        End Using
                    Else
                        ' Get the ObjectId of the BlockTableRecord
                        btrId = Nothing
                        ' Takes the first record with this name that is not erased and stops
                        ' there.
                        For Each testbtrId As ObjectId In bt
                            Dim testbtr As SymbolTableRecord = tr.GetObject(testbtrId, OpenMode.ForRead)
                            If testbtr.Name = BlockTableRecordName Then
                                If btrId <> Nothing Then
                                    ' PURGE CASE
                                    btrId = testbtrId
                                Else
                                    If Not testbtrId.IsErased Then
                                        btrId = testbtr.ObjectId
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' When only erased records carry this name, a new definition is made. A
                        ' live record is only reused if it carries the DRALAVIK_PART app name;
                        ' otherwise the whole part fails with an exception.
                        If btrId.IsNull OrElse btrId.IsErased Then
                            ' New Blocktablerecord
                            Using btr As BlockTableRecord = New BlockTableRecord()
                                btr.Name = BlockTableRecordName
                                btr.Origin = Point3d.Origin
                                Try
                                    Part.Layer = "0"
                                Catch ex As Exception
                                    LogAndPrint("Layer of part can't be set !" & vbLf & ex.Message & vbLf & ex.ToString)
                                End Try

                                btr.XData = Part.XData
                                btr.AppendEntity(Part)
                                btrId = bt.Add(btr)
                                tr.AddNewlyCreatedDBObject(btr, True)
                            End Using
                        Else
                            ' Check if Blocktablerecord (already existing and not erased) has DRALAVIK LICAD PART XDATA
                            Dim myBlock As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = tr.GetObject(btrId, OpenMode.ForWrite)
                            Dim BlockIsOk As Boolean = IsBlockDralavikPart(myBlock)
                            If Not BlockIsOk Then
                                Throw New ApplicationException(My.Resources.BlockWithTheSameNameAlreadyInTheDatabaseAn)
                            End If
                        End If
                    End If

                    bt.Dispose()

                    ' After block creation create block reference with Zero-Insert-Point
                    internal_MakePartBlock = New Autodesk.AutoCAD.DatabaseServices.BlockReference(Autodesk.AutoCAD.Geometry.Point3d.Origin, btrId)
                    Try
                        internal_MakePartBlock.Layer = "0"
                    Catch ex As Exception
                        LogAndPrint("Layer of block reference can't be set !" & vbLf & ex.Message & vbLf & ex.ToString)
                    End Try
                End Using

                LogAndPrint("Function MakePartBlock (b) (2)")

            Catch ex As Exception
                LogAndPrint("Function MakePartBlock (b) (3)")
                ShowExceptionMessage(ex)
                ' On any failure the error is shown and Nothing is returned instead of an
                ' entity.
                internal_MakePartBlock = Nothing
            End Try
        End If

        LogAndPrint("Function MakePartBlock (b) (4)")
        Return internal_MakePartBlock
    End Function

    Public Function MakePartBlock(ByVal PartDef As L3DfileFuncs.PartStructure, ByVal db As Database, ByVal tr As Transaction) As Entity

        ' Analyse XDATA and make a Block out of XDATA Information
        '     using btr2...
        '     BTR.XDATA
        '     PersistBlockReferenceDefinition (Scope, BTR, XDATA)
        LogAndPrint("Function MakePartBlock (a) (1)")

        Dim block As Entity = internal_MakePartBlock(PartDef.Obj, db, tr)

        ' The 90° turn about Z comes before the flip about X, and both come before the shift
        ' to Pos. Rotations don't commute, so changing this order places the part differently.
        If PartDef.Dreh90 Then
            RotateObjectAboutZ(block, Math.PI / 2)
        End If

        If PartDef.Kipp Then
            RotateObjectAboutX(block, Math.PI)
        End If

        ' Pos is treated as an offset from the origin, where internal_MakePartBlock put the
        ' reference.
        block.TransformBy(Matrix3d.Displacement(PartDef.Pos.GetAsVector))

        LogAndPrint("Function MakePartBlock (a) (2)")

        Return block
    End Function

    Public Function GetBlock(ByVal BlockName As String) As DBObject
        Dim res As DBObject = Nothing
        ' Start a transaction
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Try
                ' Open the Block table        
                Using bt As BlockTable = tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForWrite)
                    If bt.Has(BlockName) Then

                        For Each testbtrId As ObjectId In bt
                            ' Erased records are opened too. Only a match that is not erased
                            ' is returned, and when several match, the last one wins.
                            Dim testbtr As BlockTableRecord = tr.GetObject(testbtrId, OpenMode.ForRead, True, True)
                            If testbtr.Name = BlockName Then
                                If testbtrId.IsErased Then
                                    LogAndPrint(">>>>>>>>>>>>> Gelöschten Block " & BlockName & " gefunden ! <<<<<<<<<<<<<")
                                Else
                                    LogAndPrint(">>>>>>>>>>>>> Nicht gelöschten Block " & BlockName & " gefunden ! <<<<<<<<<<<<<<<<<<")
                                    res = testbtr
                                End If
                            End If
                        Next

                    End If

                    tr.Commit()
                    bt.Dispose()
                End Using

            Catch ex As Exception
                tr.Abort()
                ShowExceptionMessage(ex)
            End Try
        End Using

        Return res

    End Function

    Public Function BlockExist(ByVal BlockName As String) As Boolean
        ' A name held only by erased records counts as not existing.
        Return GetBlock(BlockName) <> Nothing
    End Function

    Public Sub DeleteBlock(ByVal BlockName As String)

        ' This functions
        '     - deletes a block

        Using BlkTblRecTrManager As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
            ' Start a transaction
            Using BlkTblRecTr As Transaction = BlkTblRecTrManager.StartTransaction()
                Try
                    ' Open the Block table
                    Dim blkTbl As BlockTable
                    blkTbl = BlkTblRecTr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead)

                    ' Check if a block with the given name exists
                    If blkTbl.Has(BlockName) Then

                        ' create a ObjectIdCollection for purge
                        Dim oids As ObjectIdCollection = New ObjectIdCollection()

                        Dim btrId As ObjectId
                        Dim btr As BlockTableRecord
                        ' Every record with the name is collected for the purge, including
                        ' erased ones.
                        For Each btrId In blkTbl
                            btr = BlkTblRecTr.GetObject(btrId, OpenMode.ForRead)
                            If btr.Name = BlockName Then
                                ' Get the details of all the block references of the block 
                                oids.Add(btrId)

                                If Not (btr.IsErased) Then
                                    ' Get all BlockReferences of the current BlockTableRecord
                                    Using blockrefids As ObjectIdCollection = btr.GetBlockReferenceIds(True, True)
                                        ' More than one reference throws before anything is
                                        ' erased, and the whole transaction is rolled back.
                                        If blockrefids.Count > 1 Then
                                            Throw New Exception(String.Format(My.Resources.MoreThanOneBlockReferenceForSupportBlockX0, BlockName) & vbCrLf & My.Resources.PleaseCheckManually)
                                        End If
                                        For Each blockrefid As ObjectId In blockrefids
                                            ' blockrefid represent the individual blockreferid
                                            Using supportBlockRef As Entity = BlkTblRecTr.GetObject(blockrefid, OpenMode.ForWrite)
                                                supportBlockRef.Erase(True)
                                            End Using
                                        Next
                                    End Using
                                    ' The reference is erased first, and only then the
                                    ' definition.
                                    btr.UpgradeOpen()
                                    btr.Erase(True)
                                    btr.DowngradeOpen()
                                End If
                            End If
                        Next

                        blkTbl.Dispose()
                        Dim countBefore As Integer = oids.Count
                        ' Purge the Block table record
                        HostApplicationServices.WorkingDatabase.Purge(oids)
                        Dim countAfter As Integer = oids.Count
                        If countBefore <> countAfter Then
                            ' purge is executed, switch purge
                            ShowAlertDialog(String.Format(My.Resources.SomeBlocksWithNameX0WillNotBeDeleted, BlockName))
                        End If
                    End If

                    BlkTblRecTr.Commit()

                Catch ex As Exception
                    BlkTblRecTr.Abort()
                    ShowExceptionMessage(ex)
                End Try
            End Using
        End Using
    End Sub

    Public Function BlockOrGroupExists(ByVal Name As String) As Boolean
        Return BlockExist(Name)
    End Function

    Public Function IsDralavikSupport(ByVal SupportName As String) As Boolean
        Return IsBlockDralavikSupport(SupportName)
    End Function

    Public Function IsBlockDralavikSupport(ByVal BlockName As String) As Boolean
        ' IF BLOCK IS TO UPDATE CHECK FOR XDATA
        LogAndPrint("Checking if block is a DRALAVIK support")
        Dim BlockIsOk As Boolean = False

        ' Start a transaction
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            Try
                ' Open the Block table 
                Using bt As BlockTable = tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForWrite)
                    If bt.Has(BlockName) Then

                        ' Erased records are opened too, so an erased definition with the
                        ' right xdata still returns True.
                        Dim btr As BlockTableRecord = tr.GetObject(bt(BlockName), OpenMode.ForRead, True, True)
                        Dim buf As ResultBuffer = btr.XData

                        If Not buf Is Nothing Then
                            Dim bufEnum As ResultBufferEnumerator = buf.GetEnumerator
                            While bufEnum.MoveNext
                                Dim curTypedValue As TypedValue = bufEnum.Current
                                Dim curTypedValueTypeCode As Short = curTypedValue.TypeCode
                                Dim curTypedValueValue As Object = curTypedValue.Value
                                LogAndPrint("TypedVale [" & curTypedValueTypeCode.ToString & ", " & curTypedValueValue.ToString & "]")

                                ' Any registered application name equal to DRALAVIK_SUPPORT is
                                ' enough.
                                If curTypedValueTypeCode = DxfCode.ExtendedDataRegAppName Then
                                    If curTypedValueValue.ToString = xDataFuncs.SUPPORT_APP Then
                                        LogAndPrint(">>>>>>>>>> APPLICATION NAME 'DRALAVIK_SUPPORT' FOUND !!! <<<<<<<<<<<<")
                                        BlockIsOk = True
                                    End If
                                End If
                            End While
                        End If

                    End If

                    tr.Commit()
                    bt.Dispose()
                End Using
            Catch ex As Exception
                tr.Abort()
                ShowExceptionMessage(ex)
            End Try
        End Using
        Return BlockIsOk
    End Function

    Public Function IsBlockDralavikPart(ByVal myBlock As BlockTableRecord) As Boolean
        ' IF BLOCK IS TO UPDATE CHECK FOR XDATA
        Dim BlockIsOk As Boolean = False
        ' An erased record never counts as a part block, whatever its xdata holds.
        If myBlock.IsErased = False Then
            Dim buf As ResultBuffer = myBlock.XData
            If Not buf Is Nothing Then
                Dim bufEnum As ResultBufferEnumerator = buf.GetEnumerator
                While bufEnum.MoveNext
                    Dim curTypedValue As TypedValue = bufEnum.Current
                    Dim curTypedValueTypeCode As Short = curTypedValue.TypeCode
                    Dim curTypedValueValue As Object = curTypedValue.Value
                    LogAndPrint("TypedVale [" & curTypedValueTypeCode.ToString & ", " & curTypedValueValue.ToString & "]")

                    If curTypedValueTypeCode = DxfCode.ExtendedDataRegAppName Then
                        If curTypedValueValue.ToString = xDataFuncs.PART_APP Then
                            LogAndPrint(">>>>>>>>>> APPLICATION NAME 'DRALAVIK_PART' FOUND !!! <<<<<<<<<<<<")
                            BlockIsOk = True
                        End If
                    End If
                End While
            End If
        End If

        Return BlockIsOk
    End Function

    ''' <summary>
    ''' Normalises a name in place: trims it, cuts it to 255 characters and trims again. An empty
    ''' result throws. Every character outside A-Z, a-z, 0-9 and "_" becomes "_", so "
    ''' Pipe-Clamp Ø20 " becomes "Pipe_Clamp__20".
    ''' </summary>
    Public Sub MakeBlockNameValid(ByRef BlockName As String)
        BlockName = Trim(Left(Trim(BlockName), 255))

        If BlockName.Equals(String.Empty) Then
            Throw New Exception(My.Resources.EmptyBlockNameFound)
        End If

        Dim kmax As Integer = Len(BlockName)
        For k = 1 To kmax
            Dim CHAR_ As Char = Mid(BlockName, k, 1)
            If ((CHAR_ >= "a") And (CHAR_ <= "z")) Or ((CHAR_ >= "A") And (CHAR_ <= "Z")) Or ((CHAR_ >= "0") And (CHAR_ <= "9")) Or (CHAR_ = "_") Then
            Else
                ' Exactly one character is replaced, so the length stays at kmax and the loop
                ' bound stays valid.
                BlockName = Left(BlockName, k - 1) & "_" & Mid(BlockName, k + 1)
            End If
        Next
    End Sub

End Module
