''' <summary>
''' Text helpers for the printers. Receipts go out in code page IBM860, which has no Cyrillic, so
''' their text passes through ToLatin(ToAnsii(text)) first.
''' </summary>
Public Module Utils

    Private ReadOnly Latin As New Dictionary(Of Char, String) From {
        {"а"c, "a"}, {"б"c, "b"}, {"в"c, "v"}, {"г"c, "g"}, {"д"c, "d"}, {"е"c, "e"}, {"ё"c, "yo"},
        {"ж"c, "j"}, {"з"c, "z"}, {"и"c, "i"}, {"й"c, "i"}, {"к"c, "k"}, {"л"c, "l"}, {"м"c, "m"},
        {"н"c, "n"}, {"о"c, "o"}, {"п"c, "p"}, {"р"c, "r"}, {"с"c, "s"}, {"т"c, "t"}, {"у"c, "u"},
        {"ф"c, "f"}, {"х"c, "kh"}, {"ц"c, "ts"}, {"ч"c, "ch"}, {"ш"c, "sh"}, {"щ"c, "sh"}, {"ъ"c, ""},
        {"ы"c, "y"}, {"ь"c, "i"}, {"э"c, "e"}, {"ю"c, "yu"}, {"я"c, "ya"}}

    Private ReadOnly TypeNames As New Dictionary(Of String, String) From {
        {"DINE_IN", "Эндээ"}, {"TAKE_AWAY", "Авч явах"}, {"DELIVERY", "Хүргэлт"}}

    ''' <summary>
    ''' The default for Nothing or empty text.
    ''' </summary>
    Public Function NVL(value As String, [default] As String) As String
        Return If(String.IsNullOrEmpty(value), [default], value)
    End Function

    ''' <summary>
    ''' Mongolian letters that Russian Cyrillic lacks become their nearest plain letter: Ө as О and
    ''' Ү as У.
    ''' </summary>
    Public Function ToAnsii(text As String) As String
        If text Is Nothing Then Return Nothing
        Return text.Replace("Ө"c, "О"c).Replace("ө"c, "о"c).Replace("Ү"c, "У"c).Replace("ү"c, "у"c)
    End Function

    ''' <summary>
    ''' Cyrillic to Latin letters; a capital that stands before another capital, or closes a word in
    ''' capitals, gives all its letters in capitals: "БУЦААЛТ" is "BUTSAALT", "Цай" is "Tsai".
    ''' </summary>
    Public Function ToLatin(text As String) As String
        If text Is Nothing Then Return Nothing
        Dim result As New Text.StringBuilder()
        For i As Integer = 0 To text.Length - 1
            Dim c As Char = text(i)
            Dim latinText As String = Nothing
            If Not Latin.TryGetValue(Char.ToLower(c), latinText) Then
                result.Append(c)
            ElseIf Not Char.IsUpper(c) OrElse latinText = "" Then
                result.Append(latinText)
            ElseIf (i + 1 < text.Length AndAlso Char.IsUpper(text(i + 1))) OrElse
                   ((i + 1 = text.Length OrElse Not Char.IsLetter(text(i + 1))) AndAlso i > 0 AndAlso Char.IsUpper(text(i - 1))) Then
                result.Append(latinText.ToUpper())
            Else
                result.Append(Char.ToUpper(latinText(0)) & latinText.Substring(1))
            End If
        Next
        Return result.ToString()
    End Function

    Public Function Capitalize(text As String) As String
        If String.IsNullOrEmpty(text) Then Return text
        Return Char.ToUpper(text(0)) & text.Substring(1).ToLower()
    End Function

    ''' <summary>
    ''' A receipt's name column: the name in Latin letters, cut or padded to exactly width characters
    ''' so that quantity and price line up after it.
    ''' </summary>
    Public Function ForPrint(text As String, width As Integer) As String
        Return ForPrintWrapped(text, width).PadRight(width)
    End Function

    ''' <summary>
    ''' A continuation line of a wrapped name: in Latin letters and no wider than width, with
    ''' nothing after it to line up.
    ''' </summary>
    Public Function ForPrintWrapped(text As String, width As Integer) As String
        Dim latinText As String = NVL(ToLatin(ToAnsii(text)), "")
        Return If(latinText.Length > width, latinText.Substring(0, width), latinText)
    End Function

    ''' <summary>
    ''' NormalPrinter's name column: cut or padded to width characters. It draws with a Unicode
    ''' font, so the name keeps its letters.
    ''' </summary>
    Public Function ForPrintItem(text As String, width As Integer) As String
        Dim name As String = NVL(text, "")
        Return If(name.Length > width, name.Substring(0, width), name.PadRight(width))
    End Function

    ''' <summary>
    ''' The order type's Mongolian name in Latin letters; an unknown type is printed as it is.
    ''' </summary>
    Public Function ToMongolianType(type As String) As String
        Dim name As String = Nothing
        If type IsNot Nothing AndAlso TypeNames.TryGetValue(type, name) Then Return ToLatin(ToAnsii(name))
        Return NVL(type, "")
    End Function

End Module
