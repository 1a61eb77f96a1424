''' <summary>
''' Holds project-wide shared state that any module can read or overwrite. Numeric values start at
''' zero and flags start at False, while the database path, load group, support data and parts list
''' start at their defaults.
''' </summary>
Module GlobalVars

    Public LiEMass As Double = 0
    Public LiKipp As Integer = 0
    Public LiDreh90 As Integer = 0      'Feder mit 0 Grad oder mit 90grad denken
    Public LiRohrDM As Double = 0
    Public LiBreiteEing As Double = 0
    Public LiBreiteOrig As Double = 0
    Public LiBreiteArtikel As Double = 0
    Public LiUAnschl As Integer = 0
    Public insertPartManual As Boolean = False

    Public WithType_71_72 As Boolean = False
    Public LiHoehendiff As Double = 0
    Public HaengerN As Double = 0
    Public mZoffset As Double = 0
    Public TYP53_29_X As Double = 0
    Public LiLoadGroup As String ' jetzige Belastungsgruppe für Geo Variable
    Public typ77anz As Integer
    Public typ77dis As Integer
    Public strDatenbankPfad As String
    Public Supportdata As TypeDefs.TSupportdata
    ''' <summary>
    ''' No size is declared, so the array is Nothing until something assigns it.
    ''' </summary>
    Public PartListData() As TypeDefs.TpartListData
    Public StringInRootNameSpace As String = "xx"

End Module
