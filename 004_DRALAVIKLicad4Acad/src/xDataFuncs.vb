Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The xdata that marks catalogue parts (DRALAVIK_PART) and supports (DRALAVIK_SUPPORT). The readers are
''' BlockGroup_Utils (part block names, IsBlockDralavikPart/Support), ObjectEventManager and SupportDef.GetInfo.
''' </summary>
Module xDataFuncs

    Public Const PART_APP As String = "DRALAVIK_PART"
    Public Const SUPPORT_APP As String = "DRALAVIK_SUPPORT"

    ''' <summary>
    ''' Gives the part its xdata: the article number and each dimension that is set (-99999 = not set).
    ''' </summary>
    Public Sub AddXdataToLISEGApart(ByVal ent As Entity, ByVal strLiArtikel As String, Optional ByVal Edim As Double = -99999, Optional ByVal Ldim As Double = -99999, Optional ByVal BlockPos As Double = -99999)
        RegisterApp(PART_APP)
        Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, PART_APP),
                                   New TypedValue(DxfCode.ExtendedDataAsciiString, "PartNo"),
                                   New TypedValue(DxfCode.ExtendedDataAsciiString, strLiArtikel))
        For Each kv In {New KeyValuePair(Of String, Double)("Edim", Edim), New KeyValuePair(Of String, Double)("Ldim", Ldim), New KeyValuePair(Of String, Double)("BlockPos", BlockPos)}
            If kv.Value <> -99999 Then
                rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, kv.Key))
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, kv.Value))
            End If
        Next
        ent.XData = rb
    End Sub

    ''' <summary>
    ''' The support's xdata: who made it ("LICAD_OLE" or "L3DIMP") and its hanger mark (GlobalVars.Supportdata); for a
    ''' support LICAD returned also its pipe centre ("PipeCenter") and building points ("ConPt1", "ConPt2"), in drawing
    ''' units, as the Plant 3D SupportDef.GetInfo reads them back.
    ''' </summary>
    Public Function XdataForDralavikSupport(ByVal SupportGeneratedBy As String) As ResultBuffer
        RegisterApp(SUPPORT_APP)
        Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, SUPPORT_APP),
                                   New TypedValue(DxfCode.ExtendedDataAsciiString, SupportGeneratedBy),
                                   New TypedValue(DxfCode.ExtendedDataAsciiString, "Hangermark"),
                                   New TypedValue(DxfCode.ExtendedDataAsciiString, If(GlobalVars.Supportdata.Hangermark, "")))
        With GlobalVars.Supportdata
            If .ConnectionPoints IsNot Nothing Then
                Dim MM2Units As Double = CDbl(UnitConverter.MM2AcadUnits(HostApplicationServices.WorkingDatabase))
                rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "PipeCenter"))
                rb.Add(New TypedValue(DxfCode.ExtendedDataXCoordinate, .PipeCenter * MM2Units))
                For i As Integer = 0 To .ConnectionPoints.Length - 1
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "ConPt" & (i + 1)))
                    rb.Add(New TypedValue(DxfCode.ExtendedDataXCoordinate, .ConnectionPoints(i) * MM2Units))
                Next
            End If
        End With
        Return rb
    End Function

    ''' <summary>
    ''' Registers the application name in the working drawing, as xdata needs.
    ''' </summary>
    Private Sub RegisterApp(ByVal AppName As String)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
            If Not rat.Has(AppName) Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = AppName
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
            End If
            tr.Commit()
        End Using
    End Sub

End Module
