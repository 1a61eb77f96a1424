' Lets the user pick a part type and a part number, enter its variable dimensions and drag the
' generated solid into the active drawing. Load opens the dimension database, builds a picture
' lookup table and binds the types allowed for manual selection to cbType. Choosing a type refills
' cbArtNo and the range table mydata_array, and choosing a part writes range labels and minimum
' values into the dimension boxes. Edits to the blocking position or E box restart Timer1, whose
' tick clamps the edited value to its range and derives the other value from it; DimChanging stops
' those writes from starting the timer again. The insert button validates the inputs, publishes
' them through shared variables, builds the solid, hands it to a jig drag and adds it to model
' space.
Imports System.Data.Common
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Dialog for placing a single part by hand. The type comes from DralavikTypes, the part number and
''' dimension limits from DimDataDb, and the part is then dragged into model space.
''' </summary>
Public Class InsPartManDialog
  ''' <summary>
  ''' True while code itself writes the dimension boxes or rebinds the lists. The TextChanged
  ''' handlers and Timer1_Tick return at once while it is set, so writes made by code never start
  ''' another range check.
  ''' </summary>
  Private DimChanging As Boolean
  Private BatchMode As Boolean
  ''' <summary>
  ''' The box the user edited last. Timer1_Tick reads it to decide whether Check_BlockPos or
  ''' Check_Edim runs.
  ''' </summary>
  Private ChangedDimTextbox As TextBox
  ''' <summary>
  ''' Types table filled in Load and bound to cbType; disposed together with the form.
  ''' </summary>
  Private objDataTable As DataTable
  ''' <summary>
  ''' Picture lookup table filled in Load. Row 0 holds the type key, row 1 the checkbox state the
  ''' picture belongs to and row 2 the image, with one column per picture. Pictures are stored as
  ''' columns because ReDim Preserve can only grow the last dimension.
  ''' </summary>
  Private ImageResourceNames(2, 0) As Object
  ''' <summary>
  ''' Part table returned by LiDB_GetTypeNoList for the current type, one column per part. As the
  ''' handlers below read it, row 0 is the part number, rows 1 and 2 the blocking position range,
  ''' rows 3 and 4 the E range and rows 5 and 6 the L range.
  ''' </summary>
  Private mydata_array As Object

    ''' <summary>
    ''' Picks the picture for the selected type. Keys are compared by plain string equality with
    ''' TypSchluessel, so a key must match the stored text exactly, dots and brackets included. When
    ''' the 71/72 checkbox is visible, row 1 must also equal its Checked state: TYPE11 shows Typ11
    ''' unchecked and Typ11a checked. When the checkbox is hidden, the first column with the key
    ''' wins, which for TYPE11 is Typ11. Any error, such as no selection, is swallowed and leaves
    ''' the picture empty.
    ''' </summary>
    Private Sub changeImage()
        Dim objCBboxItemContainer As DataRowView = cbType.SelectedItem
        Try
            ' Cleared first so that a type with no matching key shows no picture instead of the
            ' previous one.
            PictureBox1.Image = Nothing
            For i = LBound(ImageResourceNames, 2) To UBound(ImageResourceNames, 2)
              If ImageResourceNames(0, i) = objCBboxItemContainer.Row("TypSchluessel").ToString Then
                    If cbType71_72.Visible Then
                        If ImageResourceNames(1, i) = cbType71_72.Checked Then
                            PictureBox1.Image = ImageResourceNames(2, i)
                            Exit For
                        End If
                    Else
                        PictureBox1.Image = ImageResourceNames(2, i)
                        Exit For
                    End If
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the dimension inputs and the part list for the newly selected type. It also runs
    ''' when Load sets cbType.DataSource. The earlier DimChanging value is kept in s and restored on
    ''' the normal path and the error path.
    ''' </summary>
    Private Sub cbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbType.SelectedIndexChanged
        Dim s As Boolean = DimChanging
        Try
            lBlockPosInfo.Text = ""
            lEdimInfo.Text = ""
            lLdimInfo.Text = ""

            Dim objCBboxItemContainer As DataRowView
            Dim i As Integer

            ' Set so that clearing the three text boxes and selecting the first part below do not
            ' start Timer1.
            DimChanging = True

            i = cbType.SelectedIndex
                If i < 0 Then
                    DimChanging = s
                    Exit Sub
                End If

                ' The part list is emptied before the bounds check, so a failed refill never
                ' leaves part numbers from the previous type.
                Me.cbArtNo.Items.Clear()
                Me.cbArtNo.Text = ""

                If cbType.SelectedIndex < 0 Or cbType.SelectedIndex > cbType.Items.Count Then
                    Exit Sub
                End If

                objCBboxItemContainer = cbType.SelectedItem
            ' The group box is shown when any of the type's four flags is set. Each flag then
            ' controls its own label, box, units label and info label.
            gbDims.Visible = (objCBboxItemContainer.Row("BlockPos") Or objCBboxItemContainer.Row("Edim") Or objCBboxItemContainer.Row("Ldim") Or objCBboxItemContainer.Row("T_71_72"))

            lBlockPos.Visible = objCBboxItemContainer.Row("BlockPos")
            tbBlockPos.Visible = lBlockPos.Visible
            tbBlockPos.Text = ""
            lBlockPosUnits.Visible = lBlockPos.Visible
            lBlockPosInfo.Visible = lBlockPos.Visible

            lEdim.Visible = objCBboxItemContainer.Row("Edim")
            tbEdim.Visible = lEdim.Visible
            tbEdim.Text = ""
            lEdimUnits.Visible = lEdim.Visible
            lEdimInfo.Visible = lEdim.Visible

            lLdim.Visible = objCBboxItemContainer.Row("Ldim")
            tbLdim.Visible = lLdim.Visible
            tbLdim.Text = ""
            lLDimUnits.Visible = lLdim.Visible
            lLdimInfo.Visible = lLdim.Visible

            ' The checkbox is reset to unchecked on every type change, so changeImage below picks
            ' the entry for the unchecked state.
            cbType71_72.Visible = objCBboxItemContainer.Row("T_71_72")
            cbType71_72.Checked = False
            ' Only TYPE25 gets the 72 caption; every other type that shows the checkbox gets the
            ' 71 caption.
            If cbType.Text = "TYPE25" Then
                cbType71_72.Text = My.Resources.with_type_72
            Else
                cbType71_72.Text = My.Resources.with_type_71
            End If

            changeImage()
            Dim LDIM As Double

            ' tbLdim was cleared just above, so this call receives -1.0.
            If tbLdim.Text = "" Then LDIM = -1.0 Else LDIM = CDbl(tbLdim.Text)
            ' The table name and the three dimension flags come from the selected type row; the
            ' result replaces mydata_array for all later lookups.
            mydata_array = GlobalDbVar.DimDataDb.LiDB_GetTypeNoList(cbType.Text, objCBboxItemContainer.Row("TabName"), objCBboxItemContainer.Row("BlockPos"), objCBboxItemContainer.Row("Edim"), objCBboxItemContainer.Row("Ldim"), LDIM)

            Me.cbArtNo.Items.Clear()
            ' Each column of the result becomes one list entry, using its row 0 part number.
            For i = LBound(mydata_array, 2) To UBound(mydata_array, 2)
                Me.cbArtNo.Items.Add(mydata_array(0, i))
            Next

            ' Selecting the first part fires cbArtNo_SelectedIndexChanged, which writes the ranges
            ' and minimum values while DimChanging is still True. If the list is empty, this
            ' assignment throws and the Catch reports the error.
            Me.cbArtNo.SelectedIndex = 0

            DimChanging = s
        Catch ex As System.Exception

            DimChanging = s
            ShowExceptionMessage("Error during filling the combobox for part numbers !", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Pairs with DBopen in Load. The connection is closed here even when Load failed after opening
    ''' it.
    ''' </summary>
    Private Sub InsPartManDialog_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If objDataTable IsNot Nothing Then objDataTable.Dispose()
        GlobalDbVar.DimDataDb.DBclose()
    End Sub

    ''' <summary>
    ''' Opens the database, fills the picture table and binds the types. Everything runs inside one
    ''' Try, so an error at any step shows one message and leaves cbType unbound.
    ''' </summary>
    Private Sub InsPartManDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' Kept open for the dialog's lifetime because every type change queries the database
            ' again.
            GlobalDbVar.DimDataDb.DBopen()

            Dim k As Integer
            Dim strSQL As String

            Dim cmd As DbCommand
            Dim adp As DbDataAdapter

            ' Each block below grows the table by one column and fills the key, the checkbox state
            ' and the image.
            k = 0
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE11"
            ImageResourceNames(1, k) = False
            ImageResourceNames(2, k) = My.Resources.Typ11
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE11"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ11a
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE12, 13 & 14"
            ImageResourceNames(1, k) = False
            ImageResourceNames(2, k) = My.Resources.Typ12
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE12, 13 & 14"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ12a
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE16...9"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ16
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE16..15"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.typ161
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE16..25"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.typ162
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE18"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ18
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE19..[12]7"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ19
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE19..[34]7"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ19g
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE20.2.."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ20
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE20.9.."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ20_9
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE21"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ21
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE22"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ22
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE25"
            ImageResourceNames(1, k) = False
            ImageResourceNames(2, k) = My.Resources.Typ25
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE26"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ26
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE27.2.."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ27
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE27.9.."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ27_9
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE28"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ28
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE29"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ29
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE29..1."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ29_1
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE29..2."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ29_2
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE30"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ30
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE32"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ32
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE33"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ33
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE34"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ34
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE35"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ35
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE36"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ36
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE37"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ37
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE39"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ39
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE40"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ40
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE41"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ41
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE42"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ42
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE42..17"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ42_17
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE43"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ43
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE44"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ44
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE44..5."
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ44_5
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE45"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ45
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE46"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ46
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE48"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ48
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE49"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ49
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE51"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ51
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE52"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ52
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE53..19"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ53_19
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE53..29"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ53_29
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE54..19"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ54_19
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE54..29"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ54_29
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE54..39"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ54_39
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE56"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ56
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE57..11"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ57
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ' Two keys may point to the same image, as here and for the two TYPE58 entries.
            ImageResourceNames(0, k) = "TYPE57..12"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ57
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE58...[12]"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ58
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE58...[3456]"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ58
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE60"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ60
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE61"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ61
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE62"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ62
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE63"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ63
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE64"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ64
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE65, 66 & 67"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ65
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE73"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ73
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE74"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ74
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE75"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ75
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE76001[1234]"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.typ760
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE76..1[67]"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.typ761
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE77"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ77
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE78"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ78
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE79..11"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ791
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE79..15"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ795
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE79..19"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ799
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE79..3[49]"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ794
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE79..37"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ797
            k = k + 1
            ReDim Preserve ImageResourceNames(2, k)
            ImageResourceNames(0, k) = "TYPE79..[12]7"
            ImageResourceNames(1, k) = True
            ImageResourceNames(2, k) = My.Resources.Typ79_17

            ' Kept True across binding. Setting DataSource selects the first type and runs
            ' cbType_SelectedIndexChanged, which saves and restores this value, so its writes to
            ' the boxes do not start Timer1.
            DimChanging = True

            ' SqlTrue supplies the database's own literal for true, so only types marked as
            ' allowed for manual selection are listed.
            strSQL = "SELECT * FROM DralavikTypes where  ManSelAllowed = " & GlobalDbVar.DimDataDb.SqlTrue()

            cmd = GlobalDbVar.DimDataDb.CreateDbCommandObject(strSQL)
            ' The nested Finally blocks dispose the adapter and the command even when Fill throws;
            ' the outer Catch then reports the error.
            Try
                adp = GlobalDbVar.DimDataDb.CreateDataAdapter(cmd)
                Try
                    objDataTable = New DataTable
                    adp.Fill(objDataTable)

                Finally
                    If Not adp Is Nothing Then
                        DirectCast(adp, IDisposable).Dispose()
                    End If
                End Try
            Finally
                If Not cmd Is Nothing Then
                    DirectCast(cmd, IDisposable).Dispose()
                End If
            End Try

            ' cbType.Text therefore shows TypSchluessel, the value compared against "TYPE25",
            ' "TYPE27.9.." and the picture keys, already for the first type the data source selects.
            cbType.DisplayMember = "TypSchluessel"
            cbType.ValueMember = "ID"
            cbType.DataSource = objDataTable
            DimChanging = False

            ' Reached only when everything above succeeded; an earlier failure skips these
            ' assignments.
            insertPartManual = True
            BatchMode = False

        Catch ex As System.Exception

            ShowExceptionMessage("Error during filling the combobox for type numbers !", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Runs only the designer setup; all data loading happens in Load.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Re-picks the picture because, for types such as TYPE11 and TYPE12, the checkbox state
    ''' chooses between two images.
    ''' </summary>
    Private Sub cbType71_72_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbType71_72.CheckedChanged
        changeImage()
    End Sub

    ''' <summary>
    ''' Finds the column for the chosen part and writes its ranges and default values. The loop
    ''' stops at the first match; with no match nothing changes, and any error is reported through
    ''' the Catch.
    ''' </summary>
    Private Sub cbArtNo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbArtNo.SelectedIndexChanged
        Try
            For i = LBound(mydata_array, 2) To UBound(mydata_array, 2)
                If cbArtNo.SelectedItem.ToString = mydata_array(0, i) Then
                    ' All three labels get the error text first. If reading a range throws partway
                    ' through, visible labels that were not yet overwritten show the error text.
                    lBlockPosInfo.Text = "Error occured: No data set"
                    lEdimInfo.Text = "Error occured: No data set"
                    lLdimInfo.Text = "Error occured: No data set"
                    If lBlockPosInfo.Visible Then
                        ' For a range of 0 and 100 the label reads "( 0 .. 100)" and the box
                        ' starts at the minimum, 0. Outside a type change each write starts
                        ' Timer1. Because tbEdim is written after tbBlockPos, the E box is the one
                        ' checked when both are visible.
                        lBlockPosInfo.Text = "( " & mydata_array(1, i) & " .. " & mydata_array(2, i) & ")"
                        tbBlockPos.Text = mydata_array(1, i)
                    End If
                    If lEdimInfo.Visible Then
                        lEdimInfo.Text = "( " & mydata_array(3, i) & " .. " & mydata_array(4, i) & ")"
                        tbEdim.Text = mydata_array(3, i)
                    End If
                    If lLdimInfo.Visible Then
                        lLdimInfo.Text = "( " & mydata_array(5, i) & " .. " & mydata_array(6, i) & ")"
                        tbLdim.Text = mydata_array(5, i)
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            ShowExceptionMessage("Error during set of variable dimension info !", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the dialog, builds the solid for the chosen part and lets the user drag it into
    ''' place. The dialog is hidden during the drag and shown again afterwards, also after an error.
    ''' </summary>
    Private Sub btnInsertPart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInsertPart.Click
    Dim s As Boolean = False
    Try
      Dim my_matrix(3, 3) As Double
      ' Shared part values are reset before each insert so nothing remains from an earlier one.
      ' Only the E value, the widths and the 71/72 flag are set again below.
      LiEMass = 0.0
      LiDreh90 = 0
      LiRohrDM = 0.0
      LiBreiteEing = 0.0
      LiBreiteOrig = 0.0
      LiBreiteArtikel = 0.0
      LiUAnschl = 0
      WithType_71_72 = False
      LiHoehendiff = 0.0
      HaengerN = 0.0
      mZoffset = 0.0
      LiLoadGroup = ""
      typ77anz = 0
      typ77dis = 0

      WithType_71_72 = cbType71_72.Checked

      ' Only visible boxes are required to be non-empty; whether the text is numeric is handled
      ' further down.
      If Me.tbBlockPos.Visible And Me.tbBlockPos.Text = "" Then
        MessageBox.Show(My.Resources.No_Blocking_Position_Entered)
        Exit Sub
      End If

      If Me.tbEdim.Visible And Me.tbEdim.Text = "" Then
        MessageBox.Show(My.Resources.No_E_dimension_entered)
        Exit Sub
      End If

      If Me.tbLdim.Visible And Me.tbLdim.Text = "" Then
        MessageBox.Show(My.Resources.No_L_dimension_entered)
        Exit Sub
      End If

      ' Three cases are rejected: an empty list, empty text (comparing a string to Nothing with =
      ' is also true for ""), and typed text that does not exactly equal a list item.
      If cbArtNo.Items.Count < 1 Then
        MsgBox(My.Resources.No_PartNo_in_list)
        Exit Sub
      ElseIf cbArtNo.Text = Nothing Then
        MsgBox(My.Resources.Select_Entry_From_List)
        Exit Sub
      ElseIf cbArtNo.Items.IndexOf(cbArtNo.Text) < 0 Then
        MsgBox(My.Resources.Entered_PartNo_not_in_list)
        Exit Sub
      End If

            Dim PartNo As String = cbArtNo.Text

            ' Hidden so the user can work in the drawing during the drag. s records this so both
            ' the normal path and the error path show the dialog again. The checks above exit
            ' before hiding, so the dialog stays visible for them.
            If Me.Visible Then
                Me.Hide()
                s = True
            End If

            Dim pp(2) As Double
            Dim p1 As New TypeDefs.Vector
            p1.x = 0
            p1.y = 0
            p1.z = 0


            Dim solid As Autodesk.AutoCAD.DatabaseServices.Solid3d

            Dim istr As String
            Dim EDIM As Double
            Dim LDIM As Double

            ' Non-numeric text falls back to 0.0; the IsNumeric check prevents a conversion
            ' exception on the assignment.
            If IsNumeric(tbEdim.Text) Then
                EDIM = tbEdim.Text
            Else
                EDIM = 0.0
            End If

            If IsNumeric(tbLdim.Text) Then
                LDIM = tbLdim.Text
            Else
                LDIM = 0.0
            End If
            ' E goes to LiEMass, and L goes to both width variables.
            LiEMass = EDIM
            LiBreiteArtikel = LDIM
            LiBreiteEing = LDIM

            istr = cbType.Text

            ' For TYPE27.9.. the L value also becomes E, so L 500 gives LiEMass 500. For TYPE65,
            ' 66 & 67 the L value moves into E and all widths become zero.
            If istr = "TYPE27.9.." Then LiEMass = LiBreiteEing
            If istr = "TYPE65, 66 & 67" Then
                LiEMass = LDIM
                LiBreiteArtikel = 0.0
                LiBreiteEing = 0.0
                LDIM = 0.0
            End If

            ' When no solid comes back, only a message is shown and the dialog is shown again
            ' below.
            solid = LiPart.CreateLipart(PartNo)
            If solid Is Nothing Then
                MsgBox(My.Resources.No_geometry_elements_return_from_part_function)
            Else
                Dim my_lipartjig As DralavikPartJig = New DralavikPartJig(solid, PartNo, Autodesk.AutoCAD.Geometry.Point3d.Origin)
                ' Drag returns when the user places the part or cancels. Only OK adds the entity;
                ' any other status discards it.
                Dim res As PromptResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Drag(my_lipartjig)

                If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = my_lipartjig.GetEntity()

                    Dim point_of_insert As Autodesk.AutoCAD.Geometry.Point3d = my_lipartjig.GetPosition()
                    ' RelVect points from the drag position to the origin, so position (100, 50,
                    ' 0) gives (-100, -50, 0). Displacing by it shifts the entity by the inverse
                    ' of the drag position, and the position reaches AddEntityToModelSpace only as
                    ' its vector argument.
                    Dim RelVect As Autodesk.AutoCAD.Geometry.Vector3d = point_of_insert.GetVectorTo(Autodesk.AutoCAD.Geometry.Point3d.Origin)
                    ent.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(RelVect))

                    BlockGroup_Utils.AddEntityToModelSpace(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, ent, point_of_insert.GetAsVector())
                End If
            End If

            If s Then
                Me.Show()
            End If

        Catch ex As System.Exception

            ' Shown before the dialog reappears, so the message is not hidden behind it.
            ShowExceptionMessage(ex)
            If s Then
                Me.Show()
            End If

        End Try
    End Sub

  ''' <summary>
  ''' Restarts Timer1 on every user edit. Disabling and then enabling the timer restarts its
  ''' interval, so each keystroke postpones the check, and the check runs once after the user
  ''' pauses.
  ''' </summary>
  Private Sub tbBlockPos_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbBlockPos.TextChanged
    If DimChanging Then Exit Sub
    Timer1.Enabled = False
    ChangedDimTextbox = tbBlockPos
    Timer1.Enabled = True
  End Sub

  ''' <summary>
  ''' Same restart pattern as for the blocking position, but it records the E box so Check_Edim
  ''' runs.
  ''' </summary>
  Private Sub tbEdim_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbEdim.TextChanged
    If DimChanging Then Exit Sub
    Timer1.Enabled = False
    ChangedDimTextbox = tbEdim
    Timer1.Enabled = True
  End Sub

  ''' <summary>
  ''' Runs at most one range check per pause in typing. It does nothing while code is already
  ''' writing the boxes.
  ''' </summary>
  Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
    If DimChanging Then Exit Sub
    ' Set before the checks so their writes into the other box do not restart the timer. Disabling
    ' the timer makes the tick fire only once.
    DimChanging = True
    Timer1.Enabled = False

    If ChangedDimTextbox Is tbBlockPos Then Check_BlockPos()
    If ChangedDimTextbox Is tbEdim Then Check_Edim()

    DimChanging = False
  End Sub

    ''' <summary>
    ''' Linear search on row 0 that returns the first matching column, or -1 when the part number is
    ''' not in the table. The check methods index with this value directly, so -1 throws there and
    ''' lands in their Catch.
    ''' </summary>
    Public Function GetMyDataArrayIndex(ByVal PartNo As String) As Integer
        Dim idx As Integer = -1

        For i = LBound(mydata_array, 2) To UBound(mydata_array, 2)
            If PartNo = mydata_array(0, i) Then
                idx = i
                Exit For
            End If
        Next

        Return idx
    End Function

    ''' <summary>
    ''' Clamps the blocking position to rows 1 and 2 of the selected part and derives E from the
    ''' result.
    ''' </summary>
    Private Sub Check_BlockPos()
        Dim idx As Integer
    Dim d1 As Double
    Try
      idx = GetMyDataArrayIndex(cbArtNo.Text)

      If IsNumeric(tbBlockPos.Text) Then
                d1 = tbBlockPos.Text

                ' A value outside the range is replaced by the limit it crossed. The comparisons
                ' below then use the replaced text.
                If CDbl(tbBlockPos.Text) < CDbl(mydata_array(1, idx)) Then
                    tbBlockPos.Text = mydata_array(1, idx)
                    Beep()
                    MsgBox(My.Resources.Input_value_less_than_allowed_minimum, MsgBoxStyle.Critical)
                End If
                If CDbl(tbBlockPos.Text) > CDbl(mydata_array(2, idx)) Then
                    tbBlockPos.Text = CDbl(mydata_array(2, idx))
                    MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                    Beep()
                End If

                ' When the E range is ascending, E is the position added to row 3; otherwise it is
                ' row 3 minus the position. For example, with row 3 at 200 and row 4 at 400,
                ' position 30 gives E 230; with row 3 at 400 and row 4 at 200, it gives 370.
                If CDbl(mydata_array(3, idx)) < CDbl(mydata_array(4, idx)) Then
                    d1 = CDbl(tbBlockPos.Text) + CDbl(mydata_array(3, idx))
                Else
                    d1 = CDbl(mydata_array(3, idx)) - CDbl(tbBlockPos.Text)
                End If

                ' Negative results are not written. The write fires tbEdim_TextChanged, which
                ' returns at once because Timer1_Tick has set DimChanging.
                If d1 >= 0.0 Then tbEdim.Text = d1
            End If

            ' Cleared here as well. When the Catch runs instead, Timer1_Tick still clears the flag
            ' after this method returns.
            DimChanging = False
        Catch
      MsgBox(My.Resources.An_Error_occured_during_check_of_blocking_position_value, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Clamps the E value to the part's E range and derives the blocking position from the result.
    ''' </summary>
    Private Sub Check_Edim()
        Dim idx As Integer
        Dim d1 As Double
        Try
            idx = GetMyDataArrayIndex(cbArtNo.Text)

      If IsNumeric(tbEdim.Text) Then

        d1 = tbEdim.Text

                ' The lower limit is the smaller of rows 3 and 4 because the range can be stored
                ' either way round; for 400 and 200 it is 200.
                Dim eMin As Double = System.Math.Min(CDbl(mydata_array(3, idx)), CDbl(mydata_array(4, idx)))
                If CDbl(tbEdim.Text) < eMin Then
                    tbEdim.Text = eMin
                    Beep()
                    MsgBox(My.Resources.Input_value_less_than_allowed_minimum, MsgBoxStyle.Critical)
                End If

                ' Inverse of the mapping in Check_BlockPos. In an ascending range, E 230 with row
                ' 3 at 200 gives position 30. Otherwise row 3 is the upper limit and the position
                ' is the distance of E below it.
                If CDbl(mydata_array(3, idx)) < CDbl(mydata_array(4, idx)) Then
                    If CDbl(mydata_array(4, idx)) < CDbl(tbEdim.Text) Then
                        tbEdim.Text = CDbl(mydata_array(4, idx))
                        Beep()
                        MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                    End If
                    d1 = CDbl(tbEdim.Text) - CDbl(mydata_array(3, idx))
                Else
                    If CDbl(mydata_array(3, idx)) < CDbl(tbEdim.Text) Then
                        tbEdim.Text = CDbl(mydata_array(3, idx))
                        Beep()
                        MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                    End If
                    d1 = CDbl(mydata_array(3, idx)) - CDbl(tbEdim.Text)
                End If

                ' As in Check_BlockPos, only non-negative positions are written. The derived
                ' position is not compared against rows 1 and 2 here.
                If d1 >= 0 Then tbBlockPos.Text = d1
            End If

            ' Cleared here as well. When the Catch runs instead, Timer1_Tick still clears the
            ' flag.
            DimChanging = False
        Catch
      MsgBox(My.Resources.An_Error_occured_during_check_of_E_dim_value, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
