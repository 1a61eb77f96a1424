' Imports support definitions from L3D text files into the active AutoCAD drawing. SelectL3DFiles
' and ImportL3DFile open the dimension database, store the file's folder in the user settings and
' pass the paths to OpenL3Ds, which runs ProcessL3D once per path; the database is closed in a
' Finally block whichever way the import ends. ProcessL3D reads each file line by line into the
' shared GlobalVars.Supportdata and GlobalVars.PartListData, with PartlistColumns finding the
' column positions from the part-list headline. It then builds one solid per part through
' LiPart.CreateLipart, replaces a same-named support block if allowed and adds all parts as one
' support. When zooming is enabled and only one file is processed, the view is zoomed to the
' bounds of the created parts.
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DRALAVIK.Licad4Acad.Class_Zoom
Imports System.Reflection

Module L3DfileFuncs

    ''' <summary>
    ''' Gives the resource text that the override and not-imported messages use to name the kind of
    ''' object that already exists.
    ''' </summary>
    Public Function NameOfCombination() As String
        Return My.Resources.Block
    End Function

    ''' <summary>
    ''' Lets the user pick one or more L3D files and imports each of them. Returns True once the
    ''' selection has been processed and False if the dialog is cancelled. If an exception occurs,
    ''' it is shown and the function ends without a Return, so the result is the default False.
    ''' </summary>
    Public Function SelectL3DFiles() As Boolean
        Try
            ' Opened before the dialog so it is open for every ProcessL3D call; the Finally below
            ' closes it on OK, on cancel and on an exception.
            GlobalDbVar.DimDataDb.DBopen()

            Try
                Dim dialog As System.Windows.Forms.OpenFileDialog

                dialog = New System.Windows.Forms.OpenFileDialog()
                dialog.FileName = ""
                dialog.Filter = My.Resources.FileOpenDialog_L3D_FilterText
                dialog.Multiselect = True
                dialog.InitialDirectory = My.LicadAcadPlugInSettings.CurrL3Dpath

                If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' With Multiselect, FileName holds the first selected file, so its folder
                    ' becomes the starting folder for the next dialog.
                    My.LicadAcadPlugInSettings.CurrL3Dpath = System.IO.Path.GetDirectoryName(dialog.FileName)
                    My.LicadAcadPlugInSettings.saveUserSettings()

                    ' Passing all selected names lets OpenL3Ds enable the zoom only when exactly
                    ' one file was picked.
                    OpenL3Ds(dialog.FileNames)
                    Return True
                Else
                    Return False
                End If
            Finally
                GlobalDbVar.DimDataDb.DBclose()
            End Try
        Catch exc As Exception
            ShowExceptionMessage(exc)
        End Try
    End Function

    ''' <summary>
    ''' Imports one named file without a dialog. Returns False without changing any settings when
    ''' the file does not exist.
    ''' </summary>
    Public Function ImportL3DFile(ByVal fname As String) As Boolean
        Try
            GlobalDbVar.DimDataDb.DBopen()

            Try
                If System.IO.File.Exists(fname) Then

                    My.LicadAcadPlugInSettings.CurrL3Dpath = System.IO.Path.GetDirectoryName(fname)
                    My.LicadAcadPlugInSettings.saveUserSettings()

                    ' The array has two elements, so UBound is 1 and OpenL3Ds turns the zoom off
                    ' for this file; the leading Nothing entry is skipped by the null check in
                    ' OpenL3Ds.
                    OpenL3Ds(New String() {Nothing, fname})
                    Return True
                Else
                    Return False
                End If
            Finally
                GlobalDbVar.DimDataDb.DBclose()
            End Try
        Catch exc As Exception
            ShowExceptionMessage(exc)
        End Try
    End Function

    ''' <summary>
    ''' Runs ProcessL3D for each non-empty entry of FileNames in array order and always returns
    ''' True. Errors that ProcessL3D does not catch itself propagate to the caller's handler and
    ''' stop the remaining files.
    ''' </summary>
    Public Function OpenL3Ds(ByRef FileNames As String()) As Boolean

        Dim PathFname As String
        Dim i As Integer
        Dim ubnd As Integer

        ubnd = UBound(FileNames)

        For i = 0 To ubnd
            PathFname = FileNames(i)
            ' In VB, comparing a String with Nothing treats Nothing as an empty string, so both
            ' Nothing and "" entries are skipped.
            If PathFname <> Nothing Then
                ' ubnd = 0 holds only for a one-element array; for example {"a.l3d"} zooms, while
                ' {"a.l3d", "b.l3d"} or {Nothing, "a.l3d"} does not.
                ProcessL3D(PathFname, ubnd = 0) 'If only one file is selected, UseZoomToSupport = True
            End If
        Next
        OpenL3Ds = True
    End Function

    ''' <summary>
    ''' Removes the first space-separated token from s and converts it to a Double in value.
    ''' Example: s = "  12.5 30 A" gives value 12.5 and leaves s = "30 A". When no space remains,
    ''' the whole rest is converted and s becomes "".
    ''' </summary>
    Public Sub GetFirstDoubleInStr(ByRef s As String, ByRef value As Double)
        s = Trim(s)
        Dim i As Integer
        Dim str As String
        i = InStr(1, s, " ", vbTextCompare)
        If i > 0 Then
            str = Left(s, i - 1)
            s = Trim(Right(s, Len(s) - i))
        Else
            str = s
            s = ""
        End If
        ' The file writes "." as the decimal point, but CDbl parses with the current culture, so
        ' the point is replaced by the local separator first; without this, "12.5" could be read
        ' wrongly or fail on a comma locale.
        str = Replace(str, ".", Localization.DecimalSeparator())
        ' Throws if the token is not numeric, for example on an empty line; the exception is not
        ' caught here.
        value = CDbl(str)
    End Sub

    ''' <summary>
    ''' Takes the first space-separated token of s as an Integer and removes it from s. Unlike
    ''' GetFirstDoubleInStr, s keeps the last token when no space remains. CInt rounds a fractional
    ''' token and throws on a non-numeric one.
    ''' </summary>
    Public Sub GetFirstIntInStr(ByRef s As String, ByRef value As Integer)
        s = Trim(s)
        Dim i As Integer
        i = InStr(1, s, " ", vbTextCompare)
        If i > 0 Then
            value = CInt(Left(s, i - 1))
            s = Trim(Right(s, Len(s) - i))
        Else
            value = CInt(s)
        End If
    End Sub

    ''' <summary>
    ''' Takes the first space-separated token of s as text and removes it from s. As in
    ''' GetFirstIntInStr, s is not emptied when it holds only one token.
    ''' </summary>
    Public Sub GetFirstStrInStr(ByRef s As String, ByRef value As String)
        s = Trim(s)
        Dim i As Integer
        i = InStr(1, s, " ", vbTextCompare)
        If i > 0 Then
            value = Trim(Left(s, i - 1))
            s = Trim(Right(s, Len(s) - i))
        Else
            value = s
        End If
    End Sub

    ''' <summary>
    ''' Holds the character ranges of the fixed-width part-list columns in shared arrays indexed
    ''' like Names. IsHeadline fills the ranges from a headline, and ColStart and ColEnd read them
    ''' for every data line that follows. The ranges are valid only after IsHeadline has returned
    ''' True, because a failed call may already have overwritten some of them.
    ''' </summary>
    Public Class PartlistColumns
        ''' <summary>
        ''' Order matters: IsHeadline searches these names in this order, and ColIndex returns the
        ''' position in this list.
        ''' </summary>
        Private Const strNames As String = "Type|Ori|Rot90|Ori_Bottom|E_DIM|Pipe|Width|X-Value|Y-Value|Z-Value|Top-Con|No|Typ|Qty|Weight|Material|Description|Dimension"
        ''' <summary>
        ''' Each entry is the 1-based position where a column's header word starts in the headline.
        ''' </summary>
        Private Shared iColStartOffset As Integer()
        ''' <summary>
        ''' Each entry is the 1-based position of the last character of a column, which is the
        ''' character just before the space that starts the next header word.
        ''' </summary>
        Private Shared iColEndOffset As Integer()
        Private Shared ReadOnly Names As String() = strNames.Split("|"c)

        ''' <summary>
        ''' Allocates both offset arrays with one slot per name on first use, or when they are
        ''' shorter than Names. Existing values are not preserved when the arrays are resized.
        ''' </summary>
        Private Shared Sub RedimPositions()
            If iColStartOffset Is Nothing Then
                ReDim iColStartOffset(Names.Length - 1)
                ReDim iColEndOffset(Names.Length - 1)
            End If

            If iColStartOffset.Length < Names.Length Then
                ReDim iColStartOffset(Names.Length - 1)
                ReDim iColEndOffset(Names.Length - 1)
            End If
        End Sub

        ''' <summary>
        ''' Makes sure the arrays exist before IsHeadline writes into them.
        ''' </summary>
        Private Shared Sub InitPositions()
            RedimPositions()

            For Each v As Integer In iColStartOffset

            Next v
        End Sub

        ''' <summary>
        ''' Returns the position of Name in Names by exact comparison, or -1 when Name is not in the
        ''' list.
        ''' </summary>
        Public Shared ReadOnly Property ColIndex _
                    (ByVal Name As String) As Integer
            Get
                Dim i As Integer

                For i = 0 To Names.Length - 1
                    If Name = Names(i) Then Return i
                Next i

                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Calls RedimPositions first, so reading a column before any headline has been found gives
        ''' 0 instead of failing on a missing array.
        ''' </summary>
        Public Shared ReadOnly Property ColStart(ByVal Index As Integer) As Integer
            Get
                RedimPositions()
                Return iColStartOffset(Index)
            End Get
        End Property

        ''' <summary>
        ''' Looks up the index by name. The names used in AddPartListData2020 all appear in Names,
        ''' so this always gets a valid index.
        ''' </summary>
        Public Shared ReadOnly Property ColStart(ByVal Name As String) As Integer
            Get
                Return ColStart(ColIndex(Name))
            End Get
        End Property

        Public Shared ReadOnly Property ColEnd(ByVal Index As Integer) As Integer
            Get
                RedimPositions()
                Return iColEndOffset(Index)
            End Get
        End Property

        Public Shared ReadOnly Property ColEnd(ByVal Name As String) As Integer
            Get
                Return ColEnd(ColIndex(Name))
            End Get
        End Property

        ''' <summary>
        ''' Treats currentLine as the part-list headline only if every name in Names occurs in it,
        ''' and records each column's start and end on the way. Example: for "Type  Ori Rot90", Type
        ''' spans 1..5 and Ori spans 7..9. A False result can leave the earlier columns overwritten
        ''' with positions from this line.
        ''' </summary>
        Public Shared Function IsHeadline(ByVal currentLine As String) As Boolean
            InitPositions()

            ' Columns are searched in the order of Names, and each search finds the first header
            ' word that equals the name. Only a name that is no header word of its own is found
            ' inside another word, as Typ inside Type.
            For i As Integer = 0 To Names.Length - 1

                ' if one column name is not found, the line is no headline
                iColStartOffset(i) = InStr(" " & currentLine & " ", " " & Names(i) & " ")
                ' Fallback for a name that is not a whole word of its own, such as a header word
                ' joined to other text; the raw substring position is used instead.
                If iColStartOffset(i) < 1 Then iColStartOffset(i) = InStr(currentLine, Names(i))
                If iColStartOffset(i) < 1 Then
                    Return False
                End If

                ' " [^ ]" matches the space that is followed directly by the next header word, so
                ' a run of spaces between columns is counted as part of the left column.
                Dim r As New System.Text.RegularExpressions.Regex(" [^ ]")
                ' The 1-based start is used as a 0-based start index, so the search begins one
                ' character into the name and cannot match the space in front of it.
                Dim rm As System.Text.RegularExpressions.Match = r.Match(currentLine, iColStartOffset(i))

                ' A failed Regex match reports Index 0, and 0 cannot be a real match here because
                ' the search starts after index 0; so no later header word means the column runs
                ' to the end of the line.
                If rm.Index = 0 Then
                    iColEndOffset(i) = currentLine.Length
                Else
                    iColEndOffset(i) = rm.Index
                End If

            Next

            Return True
        End Function

    End Class

    ''' <summary>
    ''' Describes one entity that becomes part of the support block, together with its offset from
    ''' the support's insertion point.
    ''' </summary>
    Public Structure PartStructure
        Public PartNo As String
        ''' <summary>
        ''' Either the solid made by CreateLipart or the hanger-mark DBText.
        ''' </summary>
        Public Obj As Entity
        ''' <summary>
        ''' Offset in drawing units relative to the support origin; AddEntitiesAsSupport then places
        ''' the support at the scaled support coordinates.
        ''' </summary>
        Public Pos As Point3d
        ''' <summary>
        ''' True when the part's Rot90 value is exactly 1.
        ''' </summary>
        Public Dreh90 As Boolean
        ''' <summary>
        ''' True when the part's Ori value is exactly 1; it also chooses the Z formula for some part
        ''' types in ProcessL3D.
        ''' </summary>
        Public Kipp As Boolean
    End Structure

    ''' <summary>
    ''' Reads a column as a Double, replacing "." with the local decimal separator first for the
    ''' same reason as in GetFirstDoubleInStr.
    ''' </summary>
    Public Function ColValueD(ByRef s As String, ByRef ColName As String) As Double
        Return CDbl(Replace(ColValueS(s, ColName), ".", Localization.DecimalSeparator()))
    End Function

    ''' <summary>
    ''' Reads a column as an Integer. An empty or non-numeric cell makes CInt throw, and the
    ''' exception reaches the caller's handler.
    ''' </summary>
    Public Function ColValueI(ByRef s As String, ByRef ColName As String) As Integer
        Return CInt(ColValueS(s, ColName))
    End Function

    ''' <summary>
    ''' Cuts the text between ColStart and ColEnd out of one data line and trims it. Example: with
    ''' Ori at 7..9, Mid(s, 7, 9 - 7 + 1) returns characters 7 to 9. A line shorter than the start
    ''' position gives "".
    ''' </summary>
    Public Function ColValueS(ByRef s As String, ByRef ColName As String) As String
        Dim lColstart As Integer
        Dim lColEnd As Integer
        lColstart = L3DfileFuncs.PartlistColumns.ColStart(ColName)
        lColEnd = L3DfileFuncs.PartlistColumns.ColEnd(ColName)
        Return Trim(Mid(s, lColstart, lColEnd - lColstart + 1))
    End Function

    ''' <summary>
    ''' Adds one part-list line. It uses the column-position parser, which depends on the offsets
    ''' recorded by PartlistColumns.IsHeadline.
    ''' </summary>
    Public Sub AddPartListData(ByVal DataLine As String)
        AddPartListData2020(DataLine)
    End Sub

    ''' <summary>
    ''' Parses a part-list line as whitespace-separated tokens in a fixed order: type first, then
    ''' ten integers. This only works when no cell is empty and the type contains no space.
    ''' </summary>
    Public Sub AddPartListData2010(ByVal DataLine As String)
        Dim cntr As Integer
        ' UBound of the empty array that ProcessL3D creates is -1, so the first line grows the
        ' array to one element at index 0 and each later line adds one more.
        ReDim Preserve GlobalVars.PartListData(UBound(GlobalVars.PartListData) + 1)
        cntr = UBound(GlobalVars.PartListData)
        With GlobalVars.PartListData(cntr)
            GetFirstStrInStr(DataLine, .typ)
            GetFirstIntInStr(DataLine, .Ori)
            GetFirstIntInStr(DataLine, .Rot90)
            GetFirstIntInStr(DataLine, .Ori_Bottom)
            GetFirstIntInStr(DataLine, .E_DIM)
            GetFirstIntInStr(DataLine, .pipe)
            GetFirstIntInStr(DataLine, .width)
            GetFirstIntInStr(DataLine, .Xoff)
            GetFirstIntInStr(DataLine, .Yoff)
            GetFirstIntInStr(DataLine, .zoff)
            GetFirstIntInStr(DataLine, .topCon)
        End With
    End Sub

    ''' <summary>
    ''' Parses a part-list line by fixed column positions, so cells can be located by where they sit
    ''' in the line rather than by counting tokens, and the extra columns No through Dimension are
    ''' read as well.
    ''' </summary>
    Public Sub AddPartListData2020(ByVal DataLine As String)
        Dim cntr As Integer
        ReDim Preserve GlobalVars.PartListData(UBound(GlobalVars.PartListData) + 1)
        cntr = UBound(GlobalVars.PartListData)
        With GlobalVars.PartListData(cntr)
            ' Type and Typ are separate columns; IsHeadline finds the separate Typ header word by
            ' the whole-word search, so the two get different ranges.
            .typ = ColValueS(DataLine, "Type")
            .Ori = ColValueI(DataLine, "Ori")
            .Rot90 = ColValueI(DataLine, "Rot90")
            .Ori_Bottom = ColValueI(DataLine, "Ori_Bottom")
            .E_DIM = ColValueI(DataLine, "E_DIM")
            .pipe = ColValueI(DataLine, "Pipe")
            .width = ColValueI(DataLine, "Width")
            .Xoff = ColValueI(DataLine, "X-Value")
            .Yoff = ColValueI(DataLine, "Y-Value")
            .zoff = ColValueI(DataLine, "Z-Value")
            .topCon = ColValueI(DataLine, "Top-Con")
            .No = ColValueI(DataLine, "No")
            .Typ_NEW = ColValueS(DataLine, "Typ")
            .Qty = ColValueI(DataLine, "Qty")
            .Weight = ColValueD(DataLine, "Weight")
            .Material = ColValueS(DataLine, "Material")
            .Description = ColValueS(DataLine, "Description")
            .Dimension = ColValueS(DataLine, "Dimension")
        End With
    End Sub

    ''' <summary>
    ''' Entry point used by OpenL3Ds; it imports with the column-based headline detection of
    ''' ProcessL3D2020.
    ''' </summary>
    Public Sub ProcessL3D(ByVal filename As String, ByVal UseZoomToSupport As Boolean)
        ProcessL3D2020(filename, UseZoomToSupport)
    End Sub

    ''' <summary>
    ''' Imports one L3D file, detecting the part list by a fixed headline text and reading it
    ''' through AddPartListData. It also rotates the hanger-mark text by the support's Z angle. The
    ''' steps otherwise follow ProcessL3D2020, where they are described in more detail.
    ''' </summary>
    Public Sub ProcessL3D2010(ByVal filename As String, ByVal UseZoomToSupport As Boolean)
        Dim sline As String
        Dim tmpStr As String
        Dim startOfSumData As Boolean
        Dim startOfVentilDaten2 As Boolean
        Dim pos As Integer
        Dim pos2 As Integer
        Dim i As Integer
        Dim AnsDlgReturn As MsgBoxResult
        Dim hDiff As Double
        Dim HGmark2Db As String
        Dim Xmin(2) As Double
        Dim Xmax(2) As Double
        Dim cMin(2) As Double
        Dim cMax(2) As Double
        Dim lAcadObj(0) As Entity
        Dim strFmt As String
        Dim lHangerMark As String

        ' Both shared results are reset first, so data from a previous file does not carry over
        ' into this import.
        GlobalVars.PartListData = New TypeDefs.TpartListData() {}
        Dim lSolid3d As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim PartStructure(-1) As PartStructure

        GlobalVars.Supportdata = Nothing

        LogAndPrint("====================================================================================================================")
        LogAndPrint("== Sub ProcessL3D => L3D file to process : '" & filename & "'")
        LogAndPrint("====================================================================================================================")

        startOfVentilDaten2 = False
        Dim SR As New System.IO.StreamReader(filename)
        Do While Not SR.EndOfStream
            sline = SR.ReadLine()

            LogAndPrint("Input line : '" & sline & "'")
            ' Text comparison makes the marker search ignore case.
            pos2 = InStr(1, sline, "$*     002", vbTextCompare)
            pos = InStr(1, sline, "$*", vbTextCompare)

            ' Comment lines that start with "$*" at position 1 and are not the "002" line fall
            ' through every branch and are skipped without touching the section flags.
            If pos2 >= 1 Then
                pos2 = InStr(1, sline, "/", vbTextCompare)
                GlobalVars.Supportdata.LicadDrwNo = Trim(Mid(sline, pos2 + 1))
            ElseIf pos > 1 Then
                MsgBox(My.Resources.comment_sign_found_not_at_the_beginning_of_the_line)
            ElseIf pos < 1 Then
                If startOfSumData = True Then
                    startOfSumData = False
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.height)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.breiteEingabe)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.breiteDB)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Xcoor)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Xangle)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Ycoor)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Yangle)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Zcoor)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Zangle)
                    GlobalVars.Supportdata.Hangermark = sline
                ElseIf startOfVentilDaten2 = True Then
                    If Trim(sline) <> "" Then
                        AddPartListData(sline)
                    End If
                ElseIf InStr(1, sline, "Height B-EG B-DB X-Coordinate    Angle   Y-Coordinate    Angle   Z-Coordinate    Angle   Hanger-mark", vbTextCompare) = 1 Then
                    startOfSumData = True
                ElseIf InStr(1, sline, "Type  Ori Rot90 Ori_Bottom  E_DIM Pipe Width X-Value Y-Value Z-Value Top-Con", vbTextCompare) = 1 Then
                    startOfVentilDaten2 = True
                Else
                    startOfSumData = False
                    startOfVentilDaten2 = False
                End If
            End If
        Loop
        ' Exceptions thrown while reading or parsing leave the method before this line, so the
        ' reader is closed only on a normal end of file.
        SR.Close()
        If GlobalVars.PartListData.Length < 1 Then
            tmpStr = My.Resources.NoPartsFoundAbortingL3DFileProcessing
            LogAndPrint(tmpStr)
            MsgBox(tmpStr, MsgBoxStyle.Critical)
            GoTo ExitNow
        End If


        LogAndPrint("Support data")
        LogAndPrint("")
        LogAndPrint("height        : " & CStr(GlobalVars.Supportdata.height))
        LogAndPrint("breiteEingabe : " & CStr(GlobalVars.Supportdata.breiteEingabe))
        LogAndPrint("breiteDB      : " & CStr(GlobalVars.Supportdata.breiteDB))
        LogAndPrint("Xcoor         : " & CStr(GlobalVars.Supportdata.Xcoor))
        LogAndPrint("Xangle        : " & CStr(GlobalVars.Supportdata.Xangle))
        LogAndPrint("Ycoor         : " & CStr(GlobalVars.Supportdata.Ycoor))
        LogAndPrint("Yangle        : " & CStr(GlobalVars.Supportdata.Yangle))
        LogAndPrint("Zcoor         : " & CStr(GlobalVars.Supportdata.Zcoor))
        LogAndPrint("Zangle        : " & CStr(GlobalVars.Supportdata.Zangle))
        LogAndPrint("Hangermark    : " & GlobalVars.Supportdata.Hangermark)
        LogAndPrint("LICAD drw n°  : " & GlobalVars.Supportdata.LicadDrwNo)

        HGmark2Db = Trim(GlobalVars.Supportdata.Hangermark)
        If HGmark2Db = "" Then
            HGmark2Db = Trim(GlobalVars.Supportdata.LicadDrwNo)
        End If
        ' Is the support name valid?
        If HGmark2Db = "" Then
            Dim randomNo As Integer = New Random().Next(100000, 999999)
            HGmark2Db = "DRALAVIK_" + randomNo.ToString()
        End If
        BlockGroup_Utils.MakeBlockNameValid(HGmark2Db)
        If HGmark2Db = "" Then
            MsgBox(My.Resources.Can_not_set_correct_block_name, MsgBoxStyle.Critical)
            GoTo ExitNow
        End If

        ' Support already exists?
        If BlockGroup_Utils.BlockOrGroupExists(HGmark2Db) Then
            If BlockGroup_Utils.IsDralavikSupport(HGmark2Db) = False Then
                MsgBox(String.Format(My.Resources.Support_BlockName_not_imported, HGmark2Db, NameOfCombination(), HGmark2Db), MsgBoxStyle.Critical)
                GoTo ExitNow
            End If

            If My.LicadAcadPlugInSettings.SkipOverrideDialog = False Then
                AnsDlgReturn = MsgBox(
                    String.Format(My.Resources.ATTENTION_Support_0_defined_1_already_exists_Override, HGmark2Db, My.Resources.Block),
                    MsgBoxStyle.OkCancel Or MsgBoxStyle.Question)
            Else
                AnsDlgReturn = MsgBoxResult.Ok
            End If

            If AnsDlgReturn = MsgBoxResult.Ok Then
                BlockGroup_Utils.DeleteBlock(HGmark2Db)
            Else
                MsgBox(
                    String.Format(My.Resources.Support_0_not_imported_Deleting_of_existing_1_failed, HGmark2Db, NameOfCombination()),
                    MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question)
                GoTo ExitNow
            End If
        End If

        LogAndPrint("================================================================================================")
        LogAndPrint("====                                   part list                                         =======")
        LogAndPrint("================================================================================================")
        ' Column widths match the log header below, so the values of each part line up under it.
        strFmt = "{0,12} {1,3} {2,5} {3,10} {4,8} {5,5} {6,9} {7,9} {8,9} {9,9} {10,5}"
        LogAndPrint(String.Format(strFmt, _
                                  "Typ", "Ori", "Rot90",
                                  "Ori_Bottom",
                                  "E_DIM",
                                  "Pipe", "Width", "Xoff", "Yoff", "zoff", "topCon"))

        GlobalVars.insertPartManual = False

        GlobalVars.LiHoehendiff = GlobalVars.Supportdata.height
        GlobalVars.LiBreiteEing = GlobalVars.Supportdata.breiteEingabe
        GlobalVars.LiBreiteOrig = GlobalVars.Supportdata.breiteDB

        If My.LicadAcadPlugInSettings.HangermarkVisible = True Then
            lHangerMark = Trim(GlobalVars.Supportdata.Hangermark)
            If lHangerMark = "" Then
                lHangerMark = Trim(GlobalVars.Supportdata.LicadDrwNo)
            End If
            If lHangerMark = "" Then
                lHangerMark = My.Resources.NO_HANGER_MARK_SPECIFIED
            End If
            ' Insert Hangermark Object
            Dim dbt = New DBText
            dbt.TextString = lHangerMark
            dbt.Layer = My.LicadAcadPlugInSettings.Layer_Hangermark
            dbt.Height = My.LicadAcadPlugInSettings.HangermarkFontHeight
            ' Zangle is in degrees and DBText.Rotation takes radians; for example, 90 becomes π/2.
            dbt.Rotation = GlobalVars.Supportdata.Zangle * (Math.PI / 180.0)
            dbt.Position = Point3d.Origin
            dbt.HorizontalMode = TextHorizontalMode.TextCenter
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            dbt.AlignmentPoint = Point3d.Origin
            dbt.Position = Point3d.Origin
            ReDim Preserve PartStructure(UBound(PartStructure) + 1)
            With PartStructure(UBound(PartStructure))
                .Obj = dbt
                .Pos = Point3d.Origin
            End With
        End If

        If My.LicadAcadPlugInSettings.ZoomToSupport And UseZoomToSupport Then
            ' The initial window is 4000 units wide on each axis around the raw support
            ' coordinates. Min is set above max here, so the bounds loop below must seed Xmin and
            ' Xmax from the first part.
            Xmin(0) = GlobalVars.Supportdata.Xcoor + 2000.0
            Xmin(1) = GlobalVars.Supportdata.Ycoor + 2000.0
            Xmin(2) = GlobalVars.Supportdata.Zcoor + 2000.0
            Xmax(0) = GlobalVars.Supportdata.Xcoor - 2000.0
            Xmax(1) = GlobalVars.Supportdata.Ycoor - 2000.0
            Xmax(2) = GlobalVars.Supportdata.Zcoor - 2000.0

            ZoomWindow(New Point3d(Xmin(0), Xmin(1), Xmin(2)), New Point3d(Xmax(0), Xmax(1), Xmax(2)))
        End If

        Dim scalefactor As Double
        scalefactor = UnitConverter.MM2AcadUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)

        For i = LBound(GlobalVars.PartListData) To UBound(GlobalVars.PartListData)
            With GlobalVars.PartListData(i)
                LogAndPrint(String.Format(strFmt, _
                                          .typ, .Ori, .Rot90, _
                                          .Ori_Bottom, _
                                          .E_DIM, .pipe, .width, .Xoff, .Yoff, .zoff, .topCon))
                GlobalVars.LiDreh90 = .Rot90
                GlobalVars.LiKipp = .Ori
                GlobalVars.LiEMass = .E_DIM
                GlobalVars.LiRohrDM = .pipe
                GlobalVars.LiBreiteArtikel = .width

                Try
                    lSolid3d = LiPart.CreateLipart(.typ)
                    If lSolid3d Is Nothing Then
                        tmpStr = String.Format(My.Resources.No_geometry_elements_returned_from_function_CreateLiPart_for_type_no_0, .typ)
                        LogAndPrint(tmpStr)
                        MsgBox(tmpStr, MsgBoxStyle.Exclamation)
                    Else
                        'Spezielles kaltseitig isolieren
                        If Left(.typ, 2) = "53" Then
                            ' The new zoff is written back into the shared part list after the
                            ' part was logged; for example, zoff 100 with TYP53_29_X = 10 becomes
                            ' CInt(-106.4 - 10) = -116.
                            .zoff = CInt(((0 - .zoff) * 1.064) - GlobalVars.TYP53_29_X)
                        End If

                        ReDim Preserve PartStructure(UBound(PartStructure) + 1)

                        With PartStructure(UBound(PartStructure))
                            .PartNo = GlobalVars.PartListData(i).typ
                            .Obj = lSolid3d
                            .Dreh90 = (GlobalVars.LiDreh90 = 1)
                            .Kipp = (GlobalVars.PartListData(i).Ori = 1)

                            ' VB's And binds tighter than Or, so these are three separate cases:
                            ' prefix 35, 60 or 61 when not tipped, prefix 75 when tipped, or
                            ' prefix 79 with characters 5 and 6 in 34, 39, 84 or 89 when tipped.
                            If ((Left(GlobalVars.PartListData(i).typ, 2) = "35") Or (Left(GlobalVars.PartListData(i).typ, 2) = "60") Or (Left(GlobalVars.PartListData(i).typ, 2) = "61")) And (.Kipp = False) _
                                Or (Left(GlobalVars.PartListData(i).typ, 2) = "75") And (.Kipp = True) _
                                Or (Left(GlobalVars.PartListData(i).typ, 2) = "79") And ((Mid(GlobalVars.PartListData(i).typ, 5, 2) = "34") Or (Mid(GlobalVars.PartListData(i).typ, 5, 2) = "39") Or (Mid(GlobalVars.PartListData(i).typ, 5, 2) = "84") Or (Mid(GlobalVars.PartListData(i).typ, 5, 2) = "89")) And .Kipp = True Then
                                .Pos = New Point3d(
                                    GlobalVars.PartListData(i).Xoff * scalefactor,
                                    GlobalVars.PartListData(i).Yoff * scalefactor,
                                    (GlobalVars.Supportdata.height - GlobalVars.PartListData(i).zoff - GlobalVars.PartListData(i).E_DIM) * scalefactor)
                            Else
                                .Pos = New Point3d(
                                    GlobalVars.PartListData(i).Xoff * scalefactor,
                                    GlobalVars.PartListData(i).Yoff * scalefactor,
                                    (GlobalVars.Supportdata.height - GlobalVars.PartListData(i).zoff) * scalefactor)
                            End If

                            ' The solid's bounding box is taken before it is moved, so it is
                            ' shifted by the part's offset to get its position relative to the
                            ' support.
                            Dim lExtents As Extents3d = lSolid3d.MassProperties.Extents
                            lExtents.MinPoint.TransformBy(Matrix3d.Displacement(PartStructure(UBound(PartStructure)).Pos.GetAsVector))
                            lExtents.MaxPoint.TransformBy(Matrix3d.Displacement(PartStructure(UBound(PartStructure)).Pos.GetAsVector))

                            If i = LBound(GlobalVars.PartListData) Then
                                cMin(0) = lExtents.MinPoint.X
                                cMin(1) = lExtents.MinPoint.Y
                                cMin(2) = lExtents.MinPoint.Z
                                cMax(0) = lExtents.MaxPoint.X
                                cMax(1) = lExtents.MaxPoint.Y
                                cMax(2) = lExtents.MaxPoint.Z
                                Xmin = CType(cMin.Clone(), Double())
                                Xmax = CType(cMax.Clone(), Double())
                            Else
                                cMin(0) = lExtents.MinPoint.X
                                cMin(1) = lExtents.MinPoint.Y
                                cMin(2) = lExtents.MinPoint.Z
                                cMax(0) = lExtents.MaxPoint.X
                                cMax(1) = lExtents.MaxPoint.Y
                                cMax(2) = lExtents.MaxPoint.Z
                            End If

                            If Xmin(0) > cMin(0) Then Xmin(0) = cMin(0)
                            If Xmin(1) > cMin(1) Then Xmin(1) = cMin(1)
                            If Xmin(2) > cMin(2) Then Xmin(2) = cMin(2)

                            If Xmax(0) < cMax(0) Then Xmax(0) = cMax(0)
                            If Xmax(1) < cMax(1) Then Xmax(1) = cMax(1)
                            If Xmax(2) < cMax(2) Then Xmax(2) = cMax(2)
                        End With
                    End If
                Catch exc As Exception
                    ShowExceptionMessage(exc)
                End Try
            End With
        Next

        ' All parts, including the hanger mark at the origin, are handed over together with the
        ' scaled support position and Zangle; the call runs even when some parts failed and were
        ' skipped.
        Call BlockGroup_Utils.AddEntitiesAsSupport(
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database,
            HGmark2Db,
            PartStructure,
            New Point3d(
                GlobalVars.Supportdata.Xcoor * scalefactor,
                GlobalVars.Supportdata.Ycoor * scalefactor,
                GlobalVars.Supportdata.Zcoor * scalefactor),
            GlobalVars.Supportdata.Zangle,
            "L3DIMP"
            )

        If My.LicadAcadPlugInSettings.ZoomToSupport And UseZoomToSupport Then
            ' Each axis is handled separately: a span under 50 is first widened by 25 on each
            ' side, then every span gets another 50 on each side.
            For i = 0 To 2
                If Math.Abs(Xmax(i) - Xmin(i)) < 50.0 Then
                    Dim distance As Double
                    If Xmax(i) > Xmin(i) Then
                        distance = 25.0
                    Else
                        distance = -25.0
                    End If
                    Xmax(i) = Xmax(i) + distance
                    Xmin(i) = Xmin(i) - distance
                End If
                If Xmax(i) > Xmin(i) Then
                    hDiff = 50.0
                Else
                    hDiff = -50.0
                End If
                Xmax(i) = Xmax(i) + hDiff
                Xmin(i) = Xmin(i) - hDiff
            Next

            Dim dx As Double
            Dim dy As Double
            Dim dz As Double

            dx = Math.Abs(Xmax(0) - Xmin(0))
            dy = Math.Abs(Xmax(1) - Xmin(1))
            dz = Math.Abs(Xmax(2) - Xmin(2))

            ' Adding half the span on each side doubles the width of the window on every axis.
            Xmin(0) = Xmin(0) - dx / 2
            Xmin(1) = Xmin(1) - dy / 2
            Xmin(2) = Xmin(2) - dz / 2

            Xmax(0) = Xmax(0) + dx / 2
            Xmax(1) = Xmax(1) + dy / 2
            Xmax(2) = Xmax(2) + dz / 2

            ' The bounds are relative to the support origin, so the support coordinates are added
            ' to move the window onto the inserted support.
            Xmin(0) = Xmin(0) + GlobalVars.Supportdata.Xcoor
            Xmin(1) = Xmin(1) + GlobalVars.Supportdata.Ycoor
            Xmin(2) = Xmin(2) + GlobalVars.Supportdata.Zcoor
            Xmax(0) = Xmax(0) + GlobalVars.Supportdata.Xcoor
            Xmax(1) = Xmax(1) + GlobalVars.Supportdata.Ycoor
            Xmax(2) = Xmax(2) + GlobalVars.Supportdata.Zcoor

            ZoomWindow(New Point3d(Xmin(0), Xmin(1), Xmin(2)), New Point3d(Xmax(0), Xmax(1), Xmax(2)))
        End If

        LogAndPrint("====================================================================================================================")
        LogAndPrint("==                                             End of Sub ProcessL3D                                              ==")
        LogAndPrint("====================================================================================================================")
' Every abort jumps here, after any message has been shown; nothing is undone at this point.
ExitNow:
    End Sub

    ''' <summary>
    ''' Imports one L3D file as a support block in the active drawing. It reads the summary line and
    ''' the part list into the shared globals, names and checks the block, creates one solid per
    ''' part at its offset, adds all entities as a support and then zooms to the result. Every abort
    ''' path jumps to ExitNow, and an exception raised while reading propagates to the caller.
    ''' </summary>
    Public Sub ProcessL3D2020(ByVal filename As String, ByVal UseZoomToSupport As Boolean)
        Dim sline As String
        Dim tmpStr As String
        Dim startOfSumData As Boolean
        Dim startOfVentilDaten2 As Boolean
        Dim pos As Integer
        Dim pos2 As Integer
        Dim i As Integer
        Dim AnsDlgReturn As MsgBoxResult
        Dim hDiff As Double
        Dim HGmark2Db As String
        Dim Xmin(2) As Double
        Dim Xmax(2) As Double
        Dim cMin(2) As Double
        Dim cMax(2) As Double
        Dim lAcadObj(0) As Entity
        Dim strFmt As String
        Dim lHangerMark As String

        ' The part list is reset to an empty array, whose UBound of -1 lets AddPartListData grow
        ' it from index 0.
        GlobalVars.PartListData = New TypeDefs.TpartListData() {}
        Dim lSolid3d As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' Starts with no elements, so the first ReDim Preserve with UBound + 1 creates index 0.
        Dim PartStructure(-1) As PartStructure

        ' The support record is cleared so that a file without a summary or drawing-number line
        ' does not inherit values from the previous import.
        GlobalVars.Supportdata = Nothing

        LogAndPrint("====================================================================================================================")
        LogAndPrint("== Sub ProcessL3D => L3D file to process : '" & filename & "'")
        LogAndPrint("====================================================================================================================")

        startOfVentilDaten2 = False
        ' Exceptions thrown inside the loop, for example by CInt on a bad cell, leave before
        ' SR.Close is reached.
        Dim SR As New System.IO.StreamReader(filename)
        Do While Not SR.EndOfStream
            sline = SR.ReadLine()

            LogAndPrint("Input line : '" & sline & "'")
            ' Text comparison makes both marker searches ignore case. The "002" marker line
            ' carries the drawing number and is checked first, even though it also begins with
            ' "$*".
            pos2 = InStr(1, sline, "$*     002", vbTextCompare)
            pos = InStr(1, sline, "$*", vbTextCompare)

            ' Comment lines with "$*" at position 1 that are not the "002" line match none of the
            ' branches and are skipped, leaving the section flags unchanged.
            If pos2 >= 1 Then
                pos2 = InStr(1, sline, "/", vbTextCompare)
                ' The number is everything after the first "/"; if there is no "/", InStr gives 0
                ' and Mid(sline, 1) keeps the whole line.
                GlobalVars.Supportdata.LicadDrwNo = Trim(Mid(sline, pos2 + 1))
            ElseIf pos > 1 Then
                MsgBox(My.Resources.comment_sign_found_not_at_the_beginning_of_the_line)
            ElseIf pos < 1 Then
                ' Only the one line right after the summary headline is read: nine numbers in the
                ' headline's order, and whatever text remains becomes the hanger mark.
                If startOfSumData = True Then
                    startOfSumData = False
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.height)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.breiteEingabe)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.breiteDB)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Xcoor)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Xangle)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Ycoor)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Yangle)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Zcoor)
                    Call GetFirstDoubleInStr(sline, GlobalVars.Supportdata.Zangle)
                    GlobalVars.Supportdata.Hangermark = sline
                ElseIf startOfVentilDaten2 = True Then
                    If Trim(sline) <> "" Then
                        AddPartListData(sline)
                    End If
                ElseIf InStr(1, sline, "Height B-EG B-DB X-Coordinate    Angle   Y-Coordinate    Angle   Z-Coordinate    Angle   Hanger-mark", vbTextCompare) = 1 Then
                    startOfSumData = True
                ElseIf PartlistColumns.IsHeadline(sline) Then
                    startOfVentilDaten2 = True
                Else
                    startOfSumData = False
                    startOfVentilDaten2 = False
                End If
            End If
        Loop
        SR.Close()
        ' A file without a part-list headline or without data lines under it ends here with an
        ' empty part list.
        If GlobalVars.PartListData.Length < 1 Then
            tmpStr = My.Resources.NoPartsFoundAbortingL3DFileProcessing
            LogAndPrint(tmpStr)
            MsgBox(tmpStr, MsgBoxStyle.Critical)
            GoTo ExitNow
        End If


        LogAndPrint("Support data")
        LogAndPrint("")
        LogAndPrint("height        : " & CStr(GlobalVars.Supportdata.height))
        LogAndPrint("breiteEingabe : " & CStr(GlobalVars.Supportdata.breiteEingabe))
        LogAndPrint("breiteDB      : " & CStr(GlobalVars.Supportdata.breiteDB))
        LogAndPrint("Xcoor         : " & CStr(GlobalVars.Supportdata.Xcoor))
        LogAndPrint("Xangle        : " & CStr(GlobalVars.Supportdata.Xangle))
        LogAndPrint("Ycoor         : " & CStr(GlobalVars.Supportdata.Ycoor))
        LogAndPrint("Yangle        : " & CStr(GlobalVars.Supportdata.Yangle))
        LogAndPrint("Zcoor         : " & CStr(GlobalVars.Supportdata.Zcoor))
        LogAndPrint("Zangle        : " & CStr(GlobalVars.Supportdata.Zangle))
        LogAndPrint("Hangermark    : " & GlobalVars.Supportdata.Hangermark)
        LogAndPrint("LICAD drw n°  : " & GlobalVars.Supportdata.LicadDrwNo)

        ' The block name falls back from the hanger mark to the drawing number and then to a
        ' random name. Random.Next excludes the upper limit, so the number ranges from 100000 to
        ' 999998.
        HGmark2Db = Trim(GlobalVars.Supportdata.Hangermark)
        If HGmark2Db = "" Then
            HGmark2Db = Trim(GlobalVars.Supportdata.LicadDrwNo)
        End If
        ' Is the support name valid?
        If HGmark2Db = "" Then
            Dim randomNo As Integer = New Random().Next(100000, 999999)
            HGmark2Db = "DRALAVIK_" + randomNo.ToString()
        End If
        BlockGroup_Utils.MakeBlockNameValid(HGmark2Db)
        ' Checked again after MakeBlockNameValid, so a name that becomes empty during validation
        ' aborts before any block is touched.
        If HGmark2Db = "" Then
            MsgBox(My.Resources.Can_not_set_correct_block_name, MsgBoxStyle.Critical)
            GoTo ExitNow
        End If

        ' Support already exists?
        If BlockGroup_Utils.BlockOrGroupExists(HGmark2Db) Then
            ' An existing block or group is replaced only when it is an Dralavik support. Any other
            ' existing name aborts, so foreign blocks are never deleted here.
            If BlockGroup_Utils.IsDralavikSupport(HGmark2Db) = False Then
                MsgBox(String.Format(My.Resources.Support_BlockName_not_imported, HGmark2Db, NameOfCombination(), HGmark2Db), MsgBoxStyle.Critical)
                GoTo ExitNow
            End If

            ' With SkipOverrideDialog set, an existing support is replaced without asking.
            If My.LicadAcadPlugInSettings.SkipOverrideDialog = False Then
                AnsDlgReturn = MsgBox(
                    String.Format(My.Resources.ATTENTION_Support_0_defined_1_already_exists_Override, HGmark2Db, NameOfCombination()),
                    MsgBoxStyle.OkCancel Or MsgBoxStyle.Question)
            Else
                AnsDlgReturn = MsgBoxResult.Ok
            End If

            If AnsDlgReturn = MsgBoxResult.Ok Then
                ' The old block is deleted before the new parts are built, so it stays deleted
                ' even if no part of the new file can be created.
                BlockGroup_Utils.DeleteBlock(HGmark2Db)
            Else
                MsgBox(
                    String.Format(My.Resources.Support_0_not_imported_Deleting_of_existing_1_failed, HGmark2Db, NameOfCombination()),
                    MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question)
                GoTo ExitNow
            End If
        End If

        LogAndPrint("================================================================================================")
        LogAndPrint("====                                   part list                                         =======")
        LogAndPrint("================================================================================================")
        strFmt = "{0,12} {1,3} {2,5} {3,10} {4,8} {5,5} {6,9} {7,9} {8,9} {9,9} {10,5}"
        LogAndPrint(String.Format(strFmt, _
                                  "Typ", "Ori", "Rot90",
                                  "Ori_Bottom",
                                  "E_DIM",
                                  "Pipe", "Width", "Xoff", "Yoff", "zoff", "topCon"))

        ' Cleared before CreateLipart is called, so part creation runs in import mode rather than
        ' manual insertion.
        GlobalVars.insertPartManual = False

        ' These support-wide values and the per-part values set in the loop are refreshed before
        ' each CreateLipart call, so every part is created with the current support's dimensions.
        GlobalVars.LiHoehendiff = GlobalVars.Supportdata.height
        GlobalVars.LiBreiteEing = GlobalVars.Supportdata.breiteEingabe
        GlobalVars.LiBreiteOrig = GlobalVars.Supportdata.breiteDB

        ' The hanger-mark text falls back in the same order as the block name, ending with a
        ' resource text instead of a random name.
        If My.LicadAcadPlugInSettings.HangermarkVisible = True Then
            lHangerMark = Trim(GlobalVars.Supportdata.Hangermark)
            If lHangerMark = "" Then
                lHangerMark = Trim(GlobalVars.Supportdata.LicadDrwNo)
            End If
            If lHangerMark = "" Then
                lHangerMark = My.Resources.NO_HANGER_MARK_SPECIFIED
            End If
            ' Insert Hangermark Object
            Dim dbt = New DBText
            dbt.TextString = lHangerMark
            dbt.Layer = My.LicadAcadPlugInSettings.Layer_Hangermark
            dbt.Height = My.LicadAcadPlugInSettings.HangermarkFontHeight
            dbt.Position = Point3d.Origin
            dbt.HorizontalMode = TextHorizontalMode.TextCenter
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            ' With center and middle justification, DBText is placed by AlignmentPoint, so both
            ' points are set to the origin; the text then sits on the support's insertion point.
            dbt.AlignmentPoint = Point3d.Origin
            dbt.Position = Point3d.Origin
            ReDim Preserve PartStructure(UBound(PartStructure) + 1)
            With PartStructure(UBound(PartStructure))
                .Obj = dbt
                .Pos = Point3d.Origin
            End With
        End If

        ' The zoom runs only when the setting is on and OpenL3Ds was given exactly one file.
        If My.LicadAcadPlugInSettings.ZoomToSupport And UseZoomToSupport Then
            ' Min is set above max here, so the first created part overwrites both arrays. If the
            ' first part fails, the running bounds start from these values instead.
            Xmin(0) = GlobalVars.Supportdata.Xcoor + 2000.0
            Xmin(1) = GlobalVars.Supportdata.Ycoor + 2000.0
            Xmin(2) = GlobalVars.Supportdata.Zcoor + 2000.0
            Xmax(0) = GlobalVars.Supportdata.Xcoor - 2000.0
            Xmax(1) = GlobalVars.Supportdata.Ycoor - 2000.0
            Xmax(2) = GlobalVars.Supportdata.Zcoor - 2000.0

            ZoomWindow(New Point3d(Xmin(0), Xmin(1), Xmin(2)), New Point3d(Xmax(0), Xmax(1), Xmax(2)))
        End If

        Dim scalefactor As Double
        ' Part offsets and support coordinates in the file are in millimetres; multiplying them by
        ' this factor gives drawing units.
        scalefactor = UnitConverter.MM2AcadUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)

        For i = LBound(GlobalVars.PartListData) To UBound(GlobalVars.PartListData)
            With GlobalVars.PartListData(i)
                LogAndPrint(String.Format(strFmt, _
                                          .typ, .Ori, .Rot90, _
                                          .Ori_Bottom, _
                                          .E_DIM, .pipe, .width, .Xoff, .Yoff, .zoff, .topCon))
                ' Each part's values are copied to the globals just before CreateLipart runs, so a
                ' failed part does not stop the next one from getting its own values.
                GlobalVars.LiDreh90 = .Rot90
                GlobalVars.LiKipp = .Ori
                GlobalVars.LiEMass = .E_DIM
                GlobalVars.LiRohrDM = .pipe
                GlobalVars.LiBreiteArtikel = .width

                Try
                    ' A Nothing result is reported and the part is left out of the block; an
                    ' exception is shown by the Catch below and the loop continues with the next
                    ' part.
                    lSolid3d = LiPart.CreateLipart(.typ)
                    If lSolid3d Is Nothing Then
                        tmpStr = String.Format(My.Resources.No_geometry_elements_returned_from_function_CreateLiPart_for_type_no_0, .typ)
                        LogAndPrint(tmpStr)
                        MsgBox(tmpStr, MsgBoxStyle.Exclamation)
                    Else
                        'Spezielles kaltseitig isolieren
                        If Left(.typ, 2) = "53" Then
                            ' The new zoff is written back into the shared part list after the
                            ' line was logged; for example, zoff 100 with TYP53_29_X = 10 becomes
                            ' CInt(-106.4 - 10) = -116.
                            .zoff = CInt(((0 - .zoff) * 1.064) - GlobalVars.TYP53_29_X)
                        End If

                        ReDim Preserve PartStructure(UBound(PartStructure) + 1)

                        With PartStructure(UBound(PartStructure))
                            .PartNo = GlobalVars.PartListData(i).typ
                            .Obj = lSolid3d
                            ' LiDreh90 was just set from this part's Rot90, so this equals Rot90 =
                            ' 1.
                            .Dreh90 = (GlobalVars.LiDreh90 = 1)
                            .Kipp = (GlobalVars.PartListData(i).Ori = 1)

                            ' VB's And binds tighter than Or, so these are three separate cases:
                            ' prefix 35, 60 or 61 when not tipped, prefix 75 when tipped, or
                            ' prefix 79 with characters 5 and 6 in 34, 39, 84 or 89 when tipped.
                            If ((Left(GlobalVars.PartListData(i).typ, 2) = "35") Or (Left(GlobalVars.PartListData(i).typ, 2) = "60") Or (Left(GlobalVars.PartListData(i).typ, 2) = "61")) And (.Kipp = False) _
                                Or (Left(GlobalVars.PartListData(i).typ, 2) = "75") And (.Kipp = True) _
                                Or (Left(GlobalVars.PartListData(i).typ, 2) = "79") And ((Mid(GlobalVars.PartListData(i).typ, 5, 2) = "34") Or (Mid(GlobalVars.PartListData(i).typ, 5, 2) = "39") Or (Mid(GlobalVars.PartListData(i).typ, 5, 2) = "84") Or (Mid(GlobalVars.PartListData(i).typ, 5, 2) = "89")) And .Kipp = True Then
                                ' In these cases E_DIM is also subtracted: with height 500, zoff
                                ' 100, E_DIM 40 and a factor of 1, Z is 360 instead of the 400 of
                                ' the other branch.
                                .Pos = New Point3d(
                                    GlobalVars.PartListData(i).Xoff * scalefactor,
                                    GlobalVars.PartListData(i).Yoff * scalefactor,
                                    (GlobalVars.Supportdata.height - GlobalVars.PartListData(i).zoff - GlobalVars.PartListData(i).E_DIM) * scalefactor)
                            Else
                                .Pos = New Point3d(
                                    GlobalVars.PartListData(i).Xoff * scalefactor,
                                    GlobalVars.PartListData(i).Yoff * scalefactor,
                                    (GlobalVars.Supportdata.height - GlobalVars.PartListData(i).zoff) * scalefactor)
                            End If

                            ' The bounding box comes from the unmoved solid, so it is shifted by
                            ' this part's offset to give its bounds relative to the support
                            ' origin.
                            Dim lExtents As Extents3d = lSolid3d.MassProperties.Extents
                            lExtents.TransformBy(Matrix3d.Displacement(PartStructure(UBound(PartStructure)).Pos.GetAsVector))

                            ' The first part seeds both the running minimum and maximum with
                            ' copies of its own bounds; later parts only widen them in the
                            ' comparisons below.
                            If i = LBound(GlobalVars.PartListData) Then
                                cMin(0) = lExtents.MinPoint.X
                                cMin(1) = lExtents.MinPoint.Y
                                cMin(2) = lExtents.MinPoint.Z
                                cMax(0) = lExtents.MaxPoint.X
                                cMax(1) = lExtents.MaxPoint.Y
                                cMax(2) = lExtents.MaxPoint.Z
                                Xmin = CType(cMin.Clone(), Double())
                                Xmax = CType(cMax.Clone(), Double())
                            Else
                                cMin(0) = lExtents.MinPoint.X
                                cMin(1) = lExtents.MinPoint.Y
                                cMin(2) = lExtents.MinPoint.Z
                                cMax(0) = lExtents.MaxPoint.X
                                cMax(1) = lExtents.MaxPoint.Y
                                cMax(2) = lExtents.MaxPoint.Z
                            End If

                            If Xmin(0) > cMin(0) Then Xmin(0) = cMin(0)
                            If Xmin(1) > cMin(1) Then Xmin(1) = cMin(1)
                            If Xmin(2) > cMin(2) Then Xmin(2) = cMin(2)

                            If Xmax(0) < cMax(0) Then Xmax(0) = cMax(0)
                            If Xmax(1) < cMax(1) Then Xmax(1) = cMax(1)
                            If Xmax(2) < cMax(2) Then Xmax(2) = cMax(2)
                        End With
                    End If
                Catch exc As Exception
                    ShowExceptionMessage(exc)
                End Try
            End With
        Next

        ' All collected entities, including the hanger mark at the origin, are added as one
        ' support at the scaled support coordinates and rotated by Zangle. The call runs even when
        ' some parts were skipped.
        Call BlockGroup_Utils.AddEntitiesAsSupport(
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database,
            HGmark2Db,
            PartStructure,
            New Point3d(
                GlobalVars.Supportdata.Xcoor * scalefactor,
                GlobalVars.Supportdata.Ycoor * scalefactor,
                GlobalVars.Supportdata.Zcoor * scalefactor),
            GlobalVars.Supportdata.Zangle,
            "L3DIMP"
            )

        If My.LicadAcadPlugInSettings.ZoomToSupport And UseZoomToSupport Then
            ' For each axis, a span under 50 is first widened by 25 per side, then every span gets
            ' 50 more per side. The sign follows the order of the two values, so equal values end
            ' up 150 apart.
            For i = 0 To 2
                If Math.Abs(Xmax(i) - Xmin(i)) < 50.0 Then
                    Dim distance As Double
                    If Xmax(i) > Xmin(i) Then
                        distance = 25.0
                    Else
                        distance = -25.0
                    End If
                    Xmax(i) = Xmax(i) + distance
                    Xmin(i) = Xmin(i) - distance
                End If
                If Xmax(i) > Xmin(i) Then
                    hDiff = 50.0
                Else
                    hDiff = -50.0
                End If
                Xmax(i) = Xmax(i) + hDiff
                Xmin(i) = Xmin(i) - hDiff
            Next

            Dim dx As Double
            Dim dy As Double
            Dim dz As Double

            dx = Math.Abs(Xmax(0) - Xmin(0))
            dy = Math.Abs(Xmax(1) - Xmin(1))
            dz = Math.Abs(Xmax(2) - Xmin(2))

            ' Adding half the span on each side doubles the window. Example: 0..20 becomes
            ' -25..45, then -75..95, then -160..180.
            Xmin(0) = Xmin(0) - dx / 2
            Xmin(1) = Xmin(1) - dy / 2
            Xmin(2) = Xmin(2) - dz / 2

            Xmax(0) = Xmax(0) + dx / 2
            Xmax(1) = Xmax(1) + dy / 2
            Xmax(2) = Xmax(2) + dz / 2

            ' The bounds are relative to the support origin, so the scaled support position is
            ' added to move the window onto the inserted block.
            Xmin(0) = Xmin(0) + GlobalVars.Supportdata.Xcoor * scalefactor
            Xmin(1) = Xmin(1) + GlobalVars.Supportdata.Ycoor * scalefactor
            Xmin(2) = Xmin(2) + GlobalVars.Supportdata.Zcoor * scalefactor
            Xmax(0) = Xmax(0) + GlobalVars.Supportdata.Xcoor * scalefactor
            Xmax(1) = Xmax(1) + GlobalVars.Supportdata.Ycoor * scalefactor
            Xmax(2) = Xmax(2) + GlobalVars.Supportdata.Zcoor * scalefactor

            ZoomWindow(New Point3d(Xmin(0), Xmin(1), Xmin(2)), New Point3d(Xmax(0), Xmax(1), Xmax(2)))
        End If

        LogAndPrint("====================================================================================================================")
        LogAndPrint("==                                             End of Sub ProcessL3D                                              ==")
        LogAndPrint("====================================================================================================================")
' Every abort jumps here, after any message has been shown; nothing done before the abort is
' undone.
ExitNow:
    End Sub
End Module
