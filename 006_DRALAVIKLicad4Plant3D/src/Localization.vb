''' <summary>
''' Gets the current culture's decimal separator by turning 1.3 into a string and caching its second
''' character.
''' </summary>
Module Localization

    Private strDecimalSeparator As String

    Public Function DecimalSeparator() As String
        If strDecimalSeparator = "" Then strDecimalSeparator = Mid(1.3, 2, 1)
        Return strDecimalSeparator
    End Function

End Module
