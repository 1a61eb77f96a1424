' Drives a form that lets the user pick a part type and a part number from the database, shows the
' matching picture and allowed dimension ranges, and exports drawings. Load opens the database,
' builds the image table and binds the type list. Choosing a type fills the part list and
' mydata_array, and choosing a part fills the dimension fields from that array. Edits to the
' blocking position or E dimension are debounced through Timer1, then clamped and mirrored into
' the other field, while DimChanging stops the change events raised by these writes from starting
' the timer. The batch export walks types, parts and dimension variants by driving the same combo
' boxes, draws each part into a new document through btnInsertPart_Click and saves it as a DWG;
' the database is closed when the form is disposed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.Common


Public Class ExportDialog
    ''' <summary>
    ''' Guard flag: while True, text changes in tbBlockPos and tbEdim do not start Timer1, so values
    ''' written by code are not re-checked. cbType_SelectedIndexChanged and the batch export save
    ''' the previous value and restore it on exit, so nesting keeps the outer state.
    ''' </summary>
    Dim DimChanging As Boolean
    ''' <summary>
    ''' True only while btnCreate_DWGs_Click runs its export loop; it is set back to False after the
    ''' loop and on load.
    ''' </summary>
    Dim BatchMode As Boolean
    ''' <summary>
    ''' The dimension textbox the user edited last; Timer1_Tick reads it to choose which check to
    ''' run.
    ''' </summary>
    Dim ChangedDimTextbox As TextBox
    ''' <summary>
    ''' Rows of DralavikTypes bound to cbType; each row's BlockPos, Edim, Ldim and T_71_72 columns
    ''' switch fields on and off. Disposed together with the form.
    ''' </summary>
    Dim objDataTable As DataTable
    ''' <summary>
    ''' Three-row table with one column per picture: row 0 is the key compared with TypSchluessel,
    ''' row 1 the checkbox state the picture belongs to, and row 2 the image. It starts with one
    ''' column and grows during load by ReDim Preserve on its last dimension.
    ''' </summary>
    Dim ImageResourceNames(2, 0)
    ''' <summary>
    ''' Part table for the selected type as returned by LiDB_GetTypeNoList, indexed (row, part). As
    ''' used here, row 0 is the part number, rows 1 and 2 the blocking position minimum and maximum,
    ''' rows 3 and 4 the E dimension bounds and rows 5 and 6 the L dimension bounds.
    ''' </summary>
    Dim mydata_array
    Private Sub InsPartManDialog_Activated(sender As Object,
                                           e As EventArgs) Handles MyBase.Activated
    End Sub
    ''' <summary>
    ''' Picks the picture for the selected type by scanning the image table. When the 71/72 checkbox
    ''' is hidden, the first column whose key equals the type key wins; otherwise the column's row 1
    ''' flag must also equal the checkbox state. For TYPE11 with the checkbox shown and checked, the
    ''' first TYPE11 column (flag False) is skipped and Typ11a is shown. With no match the previous
    ''' picture stays.
    ''' </summary>
    Private Sub changeImage()
        Dim currentDataRow As DataRowView = cbType.SelectedItem
        For i3 As Integer = LBound(ImageResourceNames, 2) To UBound(ImageResourceNames, 2)
            ' Keys are compared as plain text, so a key such as "TYPE58...[12]" matches only a
            ' type key with exactly that text.
            If ImageResourceNames(0, i3) = currentDataRow.Row("TypSchluessel").ToString Then
                If cbType71_72.Visible = False Then
                    PictureBox1.Image = ImageResourceNames(2, i3)
                    Exit For
                Else
                    If ImageResourceNames(1, i3) = cbType71_72.Checked Then
                        PictureBox1.Image = ImageResourceNames(2, i3)
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the part side of the form for the selected type. It resets the range labels, shows
    ''' only the dimension fields the type row enables, refreshes the picture and width, reloads
    ''' mydata_array and the part list, and selects the first part. Besides the user's choice, the
    ''' batch export drives this handler by setting cbType.SelectedIndex.
    ''' </summary>
    Private Sub cbType_SelectedIndexChanged(sender As Object,
                                            e As EventArgs) Handles cbType.SelectedIndexChanged
        Dim iCbIndex As Integer
        ' Any runtime error jumps to TheErrorHandler, which shows a message and leaves through
        ' Exit_Here, so DimChanging is restored on that path as well.
        On Error GoTo TheErrorHandler

        lBlockPosInfo.Text = ""
        lEdimInfo.Text = ""
        lLdimInfo.Text = ""
        ' DimChanging is held True during the rebuild, so clearing and filling the textboxes
        ' below, including the defaults written by cbArtNo_SelectedIndexChanged, does not start
        ' Timer1. The saved value is put back on every exit path.
        Dim dimChangeing As Boolean = DimChanging
        DimChanging = True
        iCbIndex = cbType.SelectedIndex
        ' A negative index means nothing is selected; the flag is restored and the handler returns
        ' before touching any field.
        If iCbIndex < 0 Then
            DimChanging = dimChangeing
            Return
        End If
        cbArtNo.Items.Clear()
        cbArtNo.Text = ""
        If (cbType.SelectedIndex < 0) Or (cbType.SelectedIndex > cbType.Items.Count) Then
            GoTo Exit_Here
        End If
        Dim currentDataRow As DataRowView = cbType.SelectedItem
        ' Logs the type row's columns, one per line, before they are used to configure the form.
        Dim msg As String = "id            " + currentDataRow.Row("id").ToString + vbNewLine +
        "TypSchluessel " + currentDataRow.Row("TypSchluessel").ToString + vbNewLine +
        "TabName       " + currentDataRow.Row("TabName").ToString + vbNewLine +
        "ManSelAllowed " + currentDataRow.Row("ManSelAllowed").ToString + vbNewLine +
        "BlockPos      " + currentDataRow.Row("BlockPos").ToString + vbNewLine +
        "Edim          " + currentDataRow.Row("Edim").ToString + vbNewLine +
        "Ldim          " + currentDataRow.Row("Ldim").ToString + vbNewLine +
        "T_71_72       " + currentDataRow.Row("T_71_72").ToString
        LogAndPrint(msg)
        ' The row's BlockPos, Edim and Ldim values are used as booleans; each one shows or hides a
        ' label, textbox, units label and range label together, and each textbox is emptied.
        lBlockPos.Visible = currentDataRow.Row("BlockPos")
        tbBlockPos.Visible = lBlockPos.Visible
        tbBlockPos.Text = ""
        lBlockPosUnits.Visible = lBlockPos.Visible
        lBlockPosInfo.Visible = lBlockPos.Visible
        lEdim.Visible = currentDataRow.Row("Edim")
        tbEdim.Visible = lEdim.Visible
        tbEdim.Text = ""
        lEdimUnits.Visible = lEdim.Visible
        lEdimInfo.Visible = lEdim.Visible
        lLdim.Visible = currentDataRow.Row("Ldim")
        tbLdim.Visible = lLdim.Visible
        tbLdim.Text = ""
        lLDimUnits.Visible = lLdim.Visible
        lLdimInfo.Visible = lLdim.Visible
        ' The 71/72 checkbox is shown only for types whose T_71_72 is set, and it always starts
        ' unchecked. Its caption names type 72 for TYPE25 and type 71 for every other type.
        cbType71_72.Visible = currentDataRow.Row("T_71_72")
        cbType71_72.Checked = False
        If cbType.Text = "TYPE25" Then
            cbType71_72.Text = My.Resources.with_type_72
        Else
            cbType71_72.Text = My.Resources.with_type_71
        End If
        ' Runs after the checkbox is reset, so the picture matches the unchecked state.
        changeImage()
        ' The form shrinks to its minimum width when no dimension field is visible and widens to
        ' its maximum otherwise.
        If (lBlockPos.Visible = False And lEdim.Visible = False And lLdim.Visible = False) Then
            Me.Width = Me.MinimumSize.Width
        Else
            Me.Width = Me.MaximumSize.Width
        End If
        Dim v_Ldim As Double
        ' tbLdim was emptied above, so this always passes -1 as the L value to the part query.
        If tbLdim.Text = "" Then
            v_Ldim = -1
        Else
            v_Ldim = CDbl(tbLdim.Text)
        End If
        ' The query receives the displayed type text, the row's table name and the three dimension
        ' flags. Its result replaces mydata_array, which the part handler, both checks and the
        ' batch export all read.
        mydata_array = DimDataDb.LiDB_GetTypeNoList(cbType.Text, currentDataRow.Row("TabName"), currentDataRow.Row("BlockPos"), currentDataRow.Row("Edim"), currentDataRow.Row("Ldim"), v_Ldim)
        cbArtNo.Items.Clear()
        ' Row 0 of each array column becomes one cbArtNo entry in array order. With a zero lower
        ' bound, list index i and array column i name the same part, which the batch export relies
        ' on.
        For iArtNo As Integer = LBound(mydata_array, 2) To UBound(mydata_array, 2)
            cbArtNo.Items.Add(mydata_array(0, iArtNo))
        Next
        ' Selecting the first part raises cbArtNo_SelectedIndexChanged, which fills the range
        ' labels and default dimension values while DimChanging is still True. An empty part list
        ' makes this assignment throw, and control ends in the error handler.
        cbArtNo.SelectedIndex = 0
Exit_Here:
        DimChanging = dimChangeing
        Exit Sub
TheErrorHandler:
        MsgBox(My.Resources.Error_during_filling_the_combobox_for_part_numbers, MsgBoxStyle.Critical)
        GoTo Exit_Here
    End Sub
    ''' <summary>
    ''' Releases what Load acquired: the bound type table and the database opened by
    ''' DimDataDb.DBopen.
    ''' </summary>
    Private Sub ExportDialog_Disposed(sender As Object, e As System.EventArgs) Handles MyBase.Disposed
        If objDataTable IsNot Nothing Then objDataTable.Dispose()
        DimDataDb.DBclose()
    End Sub
    ''' <summary>
    ''' Opens the database, builds the image table, binds cbType to the manually selectable types,
    ''' then resets the batch state and chooses the export folder. An exception is shown through
    ''' ShowExceptionMessage, and the setup steps after the failing one are not done.
    ''' </summary>
    Private Sub InsPartManDialog_Load(sender As Object,
                                      e As EventArgs) Handles MyBase.Load
        Try
            DimDataDb.DBopen()
            Dim iCount As Integer = 0
            ' Each entry grows the table by one column with ReDim Preserve, which may only resize
            ' the last dimension; this is why the table is stored as (row, entry).
            ReDim Preserve ImageResourceNames(2, iCount)
            ' A type with two pictures gets one column per checkbox state, and changeImage chooses
            ' between them by row 1.
            ImageResourceNames(0, iCount) = "TYPE11"
            ImageResourceNames(1, iCount) = False
            ImageResourceNames(2, iCount) = My.Resources.Typ11
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE11"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ11a
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE12, 13 & 14"
            ImageResourceNames(1, iCount) = False
            ImageResourceNames(2, iCount) = My.Resources.Typ12
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE12, 13 & 14"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ12a
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE16..15"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.typ161
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE16..25"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.typ162
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE20.2.."
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ20
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE20.9.."
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ20_9
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE21"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ21
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE22"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ22
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE25"
            ImageResourceNames(1, iCount) = False
            ImageResourceNames(2, iCount) = My.Resources.Typ25
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE26"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ26
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE27.2.."
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ27
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE27.9.."
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ27_9
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE28"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ28
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE29"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ29
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE30"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ30
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE32"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ32
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE33"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ33
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE35"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ35
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE36"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ36
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE37"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ37
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE39"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ39
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE40"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ40
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE41"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ41
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE42"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ42
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE42..17"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ42_17
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE43"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ43
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE44"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ44
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE44..5."
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ44_5
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE45"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ45
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE46"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ46
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE48"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ48
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE49"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ49
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE51"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ51
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE52"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ52
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE53..19"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ53_19
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE53..29"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ53_29
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE54..19"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ54_19
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE54..29"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ54_29
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE54..39"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ54_39
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE56"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ56
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE57..11"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ57
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE57..12"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ57
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE58...[12]"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ58
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE58...[3456]"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ58
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE60"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ60
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE61"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ61
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE62"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ62
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE63"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ63
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE64"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ64
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE65, 66 & 67"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ65
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE73"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ73
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE74"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ74
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE75"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ75
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE76001[1234]"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.typ760
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE76..1[67]"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.typ761
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE77"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ77
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE78"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ78
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE79..11"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ791
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE79..15"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ795
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE79..19"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ799
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ImageResourceNames(0, iCount) = "TYPE79..3[49]"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ794
            iCount = iCount + 1
            ReDim Preserve ImageResourceNames(2, iCount)
            ' This last entry does not advance iCount, so UBound of dimension 2 is the last filled
            ' column and no empty column is left.
            ImageResourceNames(0, iCount) = "TYPE79..37"
            ImageResourceNames(1, iCount) = True
            ImageResourceNames(2, iCount) = My.Resources.Typ797
            ' Setting DataSource can select the first row and raise cbType_SelectedIndexChanged.
            ' DimChanging is True around the binding and cleared afterwards, so later user edits
            ' do start Timer1.
            DimChanging = True
            ' Only rows whose ManSelAllowed equals the true literal supplied by DimDataDb.SqlTrue
            ' are loaded.
            Dim dbCommandText As String = "SELECT * FROM DralavikTypes where  ManSelAllowed = " + DimDataDb.SqlTrue
            Using dbCommand As DbCommand = DimDataDb.CreateDbCommandObject(dbCommandText)
                Using dbDataAdapter As DbDataAdapter = DimDataDb.CreateDataAdapter(dbCommand)
                    objDataTable = New DataTable
                    dbDataAdapter.Fill(objDataTable)
                    ' DisplayMember and ValueMember are set before DataSource, so the list shows
                    ' TypSchluessel from the first binding.
                    cbType.DisplayMember = "TypSchluessel"
                    cbType.ValueMember = "ID"
                    cbType.DataSource = objDataTable
                End Using
            End Using
            DimChanging = False


            insertPartManual = True

            BatchMode = False
            ToolStripStatusLabel1.Text = ""
            StatusStrip1.Text = ""
            pbParts.Value = 0
            pbTypes.Value = 0
            ' If the saved export path is blank or no longer exists, the user's Documents folder
            ' is used instead.
            If My.LicadAcadPlugInSettings.ExportPath = "" Or System.IO.Directory.Exists(My.LicadAcadPlugInSettings.ExportPath) = False Then
                tbExportDir.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                tbExportDir.Text = My.LicadAcadPlugInSettings.ExportPath
            End If
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try
    End Sub
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Changing the 71/72 checkbox, whether the user or the batch loop does it, switches the
    ''' picture to the matching variant.
    ''' </summary>
    Private Sub cbType71_72_CheckedChanged(sender As Object, e As EventArgs) Handles cbType71_72.CheckedChanged
        changeImage()
    End Sub
    ''' <summary>
    ''' Finds the selected part's column in mydata_array by part number. It writes "( min .. max)"
    ''' into each visible range label and puts the minimum into the matching textbox. For a part
    ''' whose rows 1 and 2 are 0 and 200, the label reads "( 0 .. 200)" and tbBlockPos gets 0.
    ''' </summary>
    Private Sub cbArtNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbArtNo.SelectedIndexChanged
        For iArtNo As Integer = LBound(mydata_array, 2) To UBound(mydata_array, 2)
            If cbArtNo.SelectedItem.ToString = mydata_array(0, iArtNo) Then
                ' All three labels first get the fallback text. Only the visible labels are
                ' overwritten, so the hidden ones keep that text.
                lBlockPosInfo.Text = "Error occured: No data set"
                lEdimInfo.Text = "Error occured: No data set"
                lLdimInfo.Text = "Error occured: No data set"
                If lBlockPosInfo.Visible Then
                    lBlockPosInfo.Text = "( " + CStr(mydata_array(1, iArtNo)) + " .. " + CStr(mydata_array(2, iArtNo)) + ")"
                    tbBlockPos.Text = mydata_array(1, iArtNo)
                End If
                If lEdimInfo.Visible Then
                    lEdimInfo.Text = "( " + CStr(mydata_array(3, iArtNo)) + " .. " + CStr(mydata_array(4, iArtNo)) + ")"
                    ' When the user picks a part, DimChanging is False, so these writes start
                    ' Timer1. If both fields are visible, the E write comes last, so the tick runs
                    ' Check_Edim against the new defaults.
                    tbEdim.Text = mydata_array(3, iArtNo)
                End If
                If lLdimInfo.Visible Then
                    lLdimInfo.Text = "( " + CStr(mydata_array(5, iArtNo)) + " .. " + CStr(mydata_array(6, iArtNo)) + ")"
                    tbLdim.Text = mydata_array(5, iArtNo)
                End If
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Opens the folder browser at the current export folder, or at Documents if that folder is
    ''' blank or missing. An accepted choice is shown and saved to the user settings at once.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim mydir As String
        If tbExportDir.Text = "" Or System.IO.Directory.Exists(tbExportDir.Text) = False Then
            mydir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Else
            mydir = tbExportDir.Text
        End If
        FolderBrowserDialog1.SelectedPath = mydir
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            tbExportDir.Text = FolderBrowserDialog1.SelectedPath
            My.LicadAcadPlugInSettings.ExportPath = tbExportDir.Text
            My.LicadAcadPlugInSettings.saveUserSettings()
        End If
    End Sub
    ''' <summary>
    ''' Builds the selected part's solid and adds it to the model space of the given database. It
    ''' handles no event; the batch export calls it once for each new document. It first resets the
    ''' shared part globals and reads the 71/72 checkbox. It then validates the visible fields and
    ''' the part number, and any failure shows a message and returns normally without drawing.
    ''' </summary>
    Private Sub btnInsertPart_Click(db As Database)

        Dim transMatrix_Axis(3, 3) As Double
        ' These globals are reset to zero or empty first, so none of them keeps a value from the
        ' previous part.
        LiEMass = 0
        LiDreh90 = 0
        LiRohrDM = 0
        LiBreiteEing = 0
        LiBreiteOrig = 0
        LiBreiteArtikel = 0
        LiUAnschl = 0

        WithType_71_72 = False
        LiHoehendiff = 0
        HaengerN = 0
        mZoffset = 0
        LiLoadGroup = ""

        typ77anz = 0
        typ77dis = 0

        WithType_71_72 = cbType71_72.Checked

        ' A visible dimension field must be filled in; hidden fields are not checked.
        If tbBlockPos.Visible = True And tbBlockPos.Text = "" Then
            MsgBox(My.Resources.No_Blocking_Position_Entered)
            Exit Sub
        End If
        If tbEdim.Visible = True And tbEdim.Text = "" Then
            MsgBox(My.Resources.No_E_dimension_entered)
            Exit Sub
        End If
        If tbLdim.Visible = True And tbLdim.Text = "" Then
            MsgBox(My.Resources.No_L_dimension_entered)
            Exit Sub
        End If
        If cbArtNo.Items.Count < 1 Then
            MsgBox(My.Resources.No_PartNo_in_list)
            Exit Sub
        End If
        If cbArtNo.Text = Nothing Then
            MsgBox(My.Resources.Select_Entry_From_List)
            Exit Sub
        End If
        ' The typed part number must exactly match an entry in the list, because the text is
        ' passed to CreateLipart as it stands.
        If cbArtNo.Items.IndexOf(cbArtNo.Text) < 0 Then
            MsgBox(My.Resources.Entered_PartNo_not_in_list)
            Exit Sub
        End If

        Dim strArtNo As String = cbArtNo.Text
        Dim dPSX77
        Dim myPoint As TypeDefs.Vector
        Dim wasVisible As Boolean
        ' The form hides while the part is built and reappears in the Finally block, but only if
        ' it was visible before.
        If Me.Visible = True Then
            Me.Hide()
            wasVisible = True
        End If 'Variablen Initialisieren (Ist wegen typ77 nötig da diese 2 Funktionen aufgerufen werden)
        Try
        ' The insertion point comes from a three-element array of zeros, so the part is always
        ' placed at the origin.
        dPSX77 = New Double() {0, 0, 0}
        myPoint.x = 0
        myPoint.y = 0
        myPoint.z = 0
        myPoint.x = dPSX77(0)
        myPoint.y = dPSX77(1)
        myPoint.z = dPSX77(2)
        Dim partSolid As Solid3d
        Dim myEDim As Double, myLDim As Double
        ' An E or L field that is empty or non-numeric counts as 0, so the hidden fields, which
        ' are left empty, yield 0.
        If IsNumeric(tbEdim.Text) Then
            myEDim = CDbl(tbEdim.Text)
        Else
            myEDim = 0
        End If
        If IsNumeric(tbLdim.Text) Then
            myLDim = CDbl(tbLdim.Text)
        Else
            myLDim = 0
        End If
        ' LiEMass takes the E value and both width globals take the L value; for TYPE27.9..
        ' LiEMass takes the L value instead. With E 300 and L 500, LiEMass is normally 300 and is
        ' 500 for that type.
        LiEMass = myEDim
        LiBreiteArtikel = myLDim
        LiBreiteEing = myLDim
        If cbType.Text = "TYPE27.9.." Then
            LiEMass = LiBreiteEing
        End If
        ' When CreateLipart returns Nothing, a message is shown and nothing is added to the
        ' drawing.
        partSolid = LiPart.CreateLipart(strArtNo)
        If partSolid Is Nothing Then
            MsgBox(My.Resources.No_geometry_elements_return_from_part_function)
        Else
            BlockGroup_Utils.AddEntityToModelSpace(db, partSolid, myPoint.x, myPoint.y, myPoint.z)
        End If
        Finally
            If wasVisible = True Then Me.Show()
        End Try
    End Sub
    ''' <summary>
    ''' Exports one DWG for each part, L variant, E variant and 71/72 variant across the chosen
    ''' range of types. It drives the form's own controls: selecting a type reloads the part list
    ''' and mydata_array, selecting a part resets the fields to their minima, and the loops then
    ''' overwrite the fields before each drawing. DimChanging stays True throughout, so none of
    ''' these writes starts the validation timer.
    ''' </summary>
    Private Sub btnCreate_DWGs_Click(sender As Object, e As EventArgs) Handles btnCreate_DWGs.Click
        Dim iPart As Integer, iType As Integer
        Dim uDir As String
        LogAndPrint("btnCreate_DWGs_Click - 1")
        If tbExportDir.Text = "" Then
            MsgBox(My.Resources.Please_select_a_directory_first)
            Exit Sub
        End If
        If System.IO.Directory.Exists(tbExportDir.Text) = False Then
            MsgBox(My.Resources.directory_does_not_exist)
            Exit Sub
        End If
        uDir = tbExportDir.Text
        ' A folder path without a trailing backslash gets one, so subfolder and file names can be
        ' appended directly.
        If uDir.Substring(uDir.Length - 1, 1) <> "\" Then
            uDir = uDir + "\"
        End If
        BatchMode = True
        LogAndPrint("btnCreate_DWGs_Click - 2")
        Dim dimChangeing As Boolean = DimChanging
        DimChanging = True
        Try
            Dim iTypeStartIndex, iTypeCount As Integer
            ' With chkbTypeStartCurrent the loop starts at the selected type, otherwise at the
            ' first one. With cbOnlyCurrPrdGrp it ends where it starts, so exactly one type is
            ' exported.
            If chkbTypeStartCurrent.Checked Then
                iTypeStartIndex = cbType.SelectedIndex
            Else
                iTypeStartIndex = 0
            End If
            If cbOnlyCurrPrdGrp.Checked Then
                iTypeCount = iTypeStartIndex
            Else
                iTypeCount = cbType.Items.Count - 1
            End If
            pbTypes.Value = 0
            ' One step per type: starting at index 2 of 10 types gives a maximum of 9 - 2 + 1 = 8.
            pbTypes.Maximum = iTypeCount - iTypeStartIndex + 1
            For iType = iTypeStartIndex To iTypeCount
                pbTypes.PerformStep()
                ' Setting the index raises cbType_SelectedIndexChanged, which reloads cbArtNo and
                ' mydata_array for this type. If that index is already selected, no event fires
                ' and the lists already loaded are used.
                cbType.SelectedIndex = iType
                Dim currentDataRow As DataRowView = cbType.SelectedItem
                Dim msg As String = "id            " + currentDataRow.Row("id").ToString + vbNewLine +
                "TypSchluessel " + currentDataRow.Row("TypSchluessel").ToString + vbNewLine +
                "TabName       " + currentDataRow.Row("TabName").ToString + vbNewLine +
                "ManSelAllowed " + currentDataRow.Row("ManSelAllowed").ToString + vbNewLine +
                "BlockPos      " + currentDataRow.Row("BlockPos").ToString + vbNewLine +
                "Edim          " + currentDataRow.Row("Edim").ToString + vbNewLine +
                "Ldim          " + currentDataRow.Row("Ldim").ToString + vbNewLine +
                "T_71_72       " + currentDataRow.Row("T_71_72").ToString
                LogAndPrint(msg)
                ' A type with an L or E field gets three values for it (minimum, midpoint,
                ' maximum), and a 71/72 type gets two checkbox states. Otherwise a single pass
                ' uses the values set by the part selection.
                Dim iLdimCount As Integer, iEdimCount As Integer, i7172Count As Integer
                If currentDataRow.Row("Ldim") Then
                    iLdimCount = 3
                Else
                    iLdimCount = 1
                End If
                If currentDataRow.Row("Edim") Then
                    iEdimCount = 3
                Else
                    iEdimCount = 1
                End If
                If currentDataRow.Row("T_71_72") Then
                    i7172Count = 2
                Else
                    i7172Count = 1
                End If
                Dim iArtNoStartIndex, iArtNoCount As Integer
                ' The part start index is read after the type switch. Any real switch selects the
                ' first part, so the current-part options keep the user's choice only while the
                ' loop stays on the type already selected; the checkbox handlers below enforce
                ' this.
                If chkbPartStartCurrent.Checked Then
                    iArtNoStartIndex = cbArtNo.SelectedIndex
                Else
                    iArtNoStartIndex = 0
                End If
                If chkbOnlyCurrPart.Checked Then
                    iArtNoCount = iArtNoStartIndex
                Else
                    iArtNoCount = cbArtNo.Items.Count - 1
                End If
                pbParts.Value = 0
                ' Total drawings for this type: 4 parts with L, E and 71/72 enabled give 4 × 3 × 3
                ' × 2 = 72 steps.
                pbParts.Maximum = (iArtNoCount - iArtNoStartIndex + 1) * iLdimCount * iEdimCount * i7172Count
                For iPart = iArtNoStartIndex To iArtNoCount
                    Application.UpdateScreen()
                    ' Selecting the part runs cbArtNo_SelectedIndexChanged, which resets the
                    ' visible fields to their minima; because DimChanging is True, no check runs.
                    cbArtNo.SelectedIndex = iPart
                    For iCount8 As Integer = 1 To iLdimCount
                        If iLdimCount > 1 Then
                            If iCount8 = 1 Then
                                tbLdim.Text = mydata_array(5, iPart)
                            ElseIf iCount8 = 2 Then
                                ' The middle value uses integer division, so numeric bounds 100
                                ' and 251 give 175.
                                tbLdim.Text = (mydata_array(6, iPart) + mydata_array(5, iPart)) \ 2
                            Else
                                tbLdim.Text = mydata_array(6, iPart)
                            End If
                        End If
                        For iCount9 As Integer = 1 To iEdimCount
                            If iEdimCount > 1 Then
                                If iCount9 = 1 Then
                                    tbEdim.Text = mydata_array(3, iPart)
                                ElseIf iCount9 = 2 Then
                                    tbEdim.Text = (mydata_array(4, iPart) + mydata_array(3, iPart)) \ 2
                                Else
                                    tbEdim.Text = mydata_array(4, iPart)
                                End If
                            End If
                            For iCount7172 As Integer = 1 To i7172Count
                                ' The first pass leaves the checkbox unchecked and the second pass
                                ' checks it; each change also switches the picture through
                                ' changeImage.
                                If iCount7172 = 1 Then
                                    cbType71_72.Checked = False
                                Else
                                    cbType71_72.Checked = True
                                End If
                                pbParts.PerformStep()
                                ToolStripStatusLabel1.Text = String.Format("Type {0} of {1}; Part {2} of {3}",
                                                                           pbTypes.Value,
                                                                           pbTypes.Maximum,
                                                                           pbParts.Value,
                                                                           pbParts.Maximum)
                                ToolStripStatusLabel1.Invalidate()
                                Me.Refresh()
                                ' Each combination gets a new document from DocumentManager.Add,
                                ' and its database is passed to btnInsertPart_Click to receive the
                                ' solid.
                                Using doc2 As Document = Application.DocumentManager.Add("")
                                    Using db As Database = doc2.Database
                                        Dim filepath As String = ""
                                        Try
                                            btnInsertPart_Click(db)
                                            ' The file name starts with the part number. On the
                                            ' second 71/72 pass it adds _w72 when the part number
                                            ' starts with "25" and _w71 otherwise, then adds _L
                                            ' and _E with the values used. Part 1234 on that pass
                                            ' with L 500 and E 300 becomes 1234_w71_L500_E300, and
                                            ' _3D.dwg is appended below.
                                            Dim filename As String = cbArtNo.Text
                                            If iCount7172 > 1 Then
                                                If cbArtNo.Text.Substring(0, 2) = "25" Then
                                                    filename += "_w72"
                                                Else
                                                    filename += "_w71"
                                                End If
                                            End If
                                            If iLdimCount > 1 Then
                                                filename += "_L" + tbLdim.Text
                                            End If
                                            If iEdimCount > 1 Then
                                                filename += "_E" + tbEdim.Text
                                            End If
                                            Dim dPSX77(2) As Double
                                            dPSX77(2) = 0
                                            ' A hangermark font height of zero is replaced by 25
                                            ' in the settings before the drawing is saved.
                                            If My.LicadAcadPlugInSettings.HangermarkFontHeight = 0 Then
                                                My.LicadAcadPlugInSettings.HangermarkFontHeight = 25
                                            End If
                                            ' With chkbCreateSubFolder checked, each type gets its
                                            ' own folder named after the type text plus _3D,
                                            ' created the first time it is needed.
                                            If chkbCreateSubFolder.Checked Then
                                                Dim subfolder As String
                                                subfolder = uDir + cbType.Text + "_3D\"
                                                If System.IO.Directory.Exists(subfolder) = False Then
                                                    System.IO.Directory.CreateDirectory(subfolder)
                                                End If
                                                filepath = subfolder + filename + "_3D.dwg"
                                            Else
                                                filepath = uDir + filename + "_3D.dwg"
                                            End If
                                            ' The view is switched to south-west isometric by
                                            ' sending a command string to the active document. A
                                            ' failure here is only logged, so the file is still
                                            ' saved.
                                            Try

                                                Dim PSight() As Double = {-1, -1, 0}
                                                PSight(2) = 1
                                                LogAndPrint("btnCreate_DWGs_Click - 3")
                                                Dim doc As Interop.AcadDocument = doc2.GetAcadDocument()
                                                LogAndPrint("btnCreate_DWGs_Click - 4")
                                                Dim acadApp As Interop.AcadApplication
                                                acadApp = Application.AcadApplication
                                                LogAndPrint("btnCreate_DWGs_Click - 5")
                                                Dim cmdstring As String = "_-view _swiso "
                                                acadApp.ActiveDocument.SendCommand(cmdstring)
                                                LogAndPrint("btnCreate_DWGs_Click - 6")
                                            Catch ex As System.Exception
                                                LogAndPrint(ex)
                                                LogAndPrint(">>>>>>>>>>>>> Change view error : " + cbArtNo.Text + vbCr + CStr(Err.Number) + " : " + Err.Description + " <<<<<<<<<<<<<<<<<<<<<<<<<")
                                                LogAndPrint("Exception :" + ex.ToString)
                                                LogAndPrint("Message:   " + ex.Message)
                                                LogAndPrint("    iType = " + CStr(iType))
                                                LogAndPrint("    iPart = " + CStr(iPart))
                                            End Try
                                            ' CloseAndSave writes the document to filepath. If it
                                            ' fails, the error is logged with the path and both
                                            ' loop indices, and the loop moves on.
                                            Try
                                                doc2.CloseAndSave(filepath)
                                            Catch ex As System.Exception
                                                LogAndPrint(ex)
                                                LogAndPrint(">>>>>>>>>>>>> Save Error for type : " + cbArtNo.Text + vbCr + CStr(Err.Number) + " : " + Err.Description + " <<<<<<<<<<<<<<<<<<<<<<<<<")
                                                LogAndPrint("Exception :" + ex.ToString)
                                                LogAndPrint("Message:   " + ex.Message)
                                                LogAndPrint("File name: """ + filepath + """")
                                                LogAndPrint("    iType = " + CStr(iType))
                                                LogAndPrint("    iPart = " + CStr(iPart))
                                            End Try
                                            LogAndPrint(filename + " done")
                                        Catch ex As System.Exception
                                            LogAndPrint(ex)
                                            LogAndPrint(">>>>>>>>>>>>> Error for type : " + cbArtNo.Text + vbCr + CStr(Err.Number) + " : " + Err.Description + " <<<<<<<<<<<<<<<<<<<<<<<<<")
                                            LogAndPrint("    iType = " + CStr(iType))
                                            LogAndPrint("    iPart = " + CStr(iPart))
                                            doc2.CloseAndDiscard()
                                        End Try
                                    End Using
                                End Using
                            Next 'Next iCount7172
                        Next ' iCount9 = 1 To iEdimCount
                    Next ' Next iCount8
                Next 'Next iPart
            Next 'Next iType
            ' Reached only when all the loops finish. The progress bars and status text are reset
            ' here and in the catch below.
            MsgBox(My.Resources.All_parts_exported)
            ToolStripStatusLabel1.Text = ""
            StatusStrip1.Text = ""
            pbParts.Value = 0
            pbTypes.Value = 0
        Catch ex As System.Exception
            LogAndPrint(ex)
            MsgBox(CStr(Err.Number) + " : " + Err.Description)
            ToolStripStatusLabel1.Text = ""
            StatusStrip1.Text = ""
            pbParts.Value = 0
            pbTypes.Value = 0
        End Try
        ' Runs after either outcome and puts DimChanging back to the value it had on entry.
        BatchMode = False
        DimChanging = dimChangeing
    End Sub
    ''' <summary>
    ''' A user edit restarts Timer1, so the check runs once typing pauses for the timer's interval.
    ''' Each keystroke disables and re-enables the timer, and the box edited last decides which
    ''' check runs.
    ''' </summary>
    Private Sub tbBlockPos_TextChanged(sender As Object,
                                       e As EventArgs) Handles tbBlockPos.TextChanged
        If Not DimChanging Then
            Timer1.Enabled = False
            ChangedDimTextbox = tbBlockPos
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub tbEdim_TextChanged(sender As Object,
                                   e As EventArgs) Handles tbEdim.TextChanged
        If Not DimChanging Then
            Timer1.Enabled = False
            ChangedDimTextbox = tbEdim
            Timer1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs the check for the box edited last, once. DimChanging is set first, so the value each
    ''' check writes into the other box does not start the timer again; otherwise the two fields
    ''' would keep triggering each other.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object,
                            e As EventArgs) Handles Timer1.Tick
        If Not DimChanging Then
            DimChanging = True
            Timer1.Enabled = False
            If (ChangedDimTextbox Is tbBlockPos) Then
                Check_BlockPos()
            End If
            If ChangedDimTextbox Is tbEdim Then
                Check_Edim()
            End If
            DimChanging = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the first column of mydata_array whose row 0 equals PartNo, or -1 if no column does.
    ''' </summary>
    Public Function GetMyDataArrayIndex(ByVal PartNo As String) As Integer
        GetMyDataArrayIndex = -1
        For iArtNo As Integer = LBound(mydata_array, 2) To UBound(mydata_array, 2)
            If PartNo = mydata_array(0, iArtNo) Then
                GetMyDataArrayIndex = iArtNo : Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Clamps the blocking position to the part's rows 1 and 2, then sets the E field to the
    ''' position plus the row 3 value when that sum is not negative. With bounds 0 and 200, row 3 at
    ''' 350 and an input of 250, the field becomes 200 and E becomes 550. An unknown part gives
    ''' index -1, the array access throws, and the catch shows the error message.
    ''' </summary>
    Private Sub Check_BlockPos()
        Try
            Dim i_iArtNo As Integer = GetMyDataArrayIndex(cbArtNo.Text)
            If IsNumeric(tbBlockPos.Text) = True Then 'BlockPOS
                Dim iValue As Double
                iValue = tbBlockPos.Text
                If CDbl(tbBlockPos.Text) < CDbl(mydata_array(1, i_iArtNo)) Then
                    tbBlockPos.Text = mydata_array(1, i_iArtNo)
                    Beep()
                    MsgBox(My.Resources.Input_value_less_than_allowed_minimum, MsgBoxStyle.Critical)
                End If
                If CDbl(tbBlockPos.Text) > CDbl(mydata_array(2, i_iArtNo)) Then
                    tbBlockPos.Text = CStr(CDbl(mydata_array(2, i_iArtNo)))
                    MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                    Beep()
                End If
                iValue = CDbl(tbBlockPos.Text) + CDbl(mydata_array(3, i_iArtNo))
                If iValue >= 0 Then
                    tbEdim.Text = iValue
                End If
            End If
            DimChanging = False
        Catch
            MsgBox(My.Resources.An_Error_occured_during_check_of_blocking_position_value, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Clamps E to the range spanned by rows 3 and 4, then writes the derived blocking position
    ''' back. A non-numeric entry is left unchanged and nothing is written.
    ''' </summary>
    Private Sub Check_Edim()
        Try
            Dim i_iArtNo As Integer = GetMyDataArrayIndex(cbArtNo.Text)
            If IsNumeric(tbEdim.Text) = True Then
                Dim iValue As Double
                iValue = tbEdim.Text
                ' Min and Max accept the bounds in either order. With row 3 at 500 and row 4 at
                ' 300, the range is 300 to 500, and E 450 gives a blocking position of 50.
                Dim eMin As Double = System.Math.Min(CDbl(mydata_array(3, i_iArtNo)), CDbl(mydata_array(4, i_iArtNo)))
                Dim eMax As Double = System.Math.Max(CDbl(mydata_array(3, i_iArtNo)), CDbl(mydata_array(4, i_iArtNo)))
                If CDbl(tbEdim.Text) < eMin Then
                    tbEdim.Text = CStr(eMin)
                    Beep()
                    MsgBox(My.Resources.Input_value_less_than_allowed_minimum, MsgBoxStyle.Critical)
                End If
                If CDbl(tbEdim.Text) > eMax Then
                    tbEdim.Text = CStr(eMax)
                    Beep()
                    MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                End If
                ' The position is the distance of E from row 3, whichever way the range runs.
                iValue = System.Math.Abs(CDbl(tbEdim.Text) - CDbl(mydata_array(3, i_iArtNo)))
                tbBlockPos.Text = iValue
            End If
            DimChanging = False
        Catch
            MsgBox(My.Resources.An_Error_occured_during_check_of_E_dim_value, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Starting at the current part means exporting only the current type, starting from it, so
    ''' both type boxes are checked and locked. Unchecking unlocks them but leaves them checked. The
    ''' handler acts only while its own box is enabled.
    ''' </summary>
    Private Sub chkbPartStartCurrent_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkbPartStartCurrent.CheckedChanged
        If chkbPartStartCurrent.Enabled Then
            If chkbPartStartCurrent.Checked Then
                chkbTypeStartCurrent.Checked = True
                chkbTypeStartCurrent.Enabled = False
                cbOnlyCurrPrdGrp.Checked = True
                cbOnlyCurrPrdGrp.Enabled = False
            Else
                chkbTypeStartCurrent.Enabled = True
                cbOnlyCurrPrdGrp.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exporting only the current part checks and locks all three related boxes. If the
    ''' start-at-current-part box was unchecked, setting it also runs its own handler, which locks
    ''' the type boxes again.
    ''' </summary>
    Private Sub chkbOnlyCurrPart_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkbOnlyCurrPart.CheckedChanged
        If chkbOnlyCurrPart.Enabled Then
            If chkbOnlyCurrPart.Checked Then
                chkbTypeStartCurrent.Checked = True
                chkbTypeStartCurrent.Enabled = False
                cbOnlyCurrPrdGrp.Checked = True
                cbOnlyCurrPrdGrp.Enabled = False
                chkbPartStartCurrent.Checked = True
                chkbPartStartCurrent.Enabled = False
            Else
                chkbTypeStartCurrent.Enabled = True
                cbOnlyCurrPrdGrp.Enabled = True
                chkbPartStartCurrent.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Exporting only the current type forces the loop to start at it. The type loop's first and
    ''' last index are then both the selected index, not index 0.
    ''' </summary>
    Private Sub cbOnlyCurrPrdGrp_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbOnlyCurrPrdGrp.CheckedChanged
        If cbOnlyCurrPrdGrp.Enabled Then
            If cbOnlyCurrPrdGrp.Checked Then
                chkbTypeStartCurrent.Checked = True
                chkbTypeStartCurrent.Enabled = False
            Else
                chkbTypeStartCurrent.Enabled = True
            End If
        End If
    End Sub
End Class
