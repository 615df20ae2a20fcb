''' <summary>
''' Base for the order printers: Print runs PrintMultiple when config.Multiple is set and
''' PrintSingle otherwise. The items field starts as order.Items. Subclasses may replace it with a
''' narrower list before each print, so their page handlers draw only that list. GetNumber and
''' GetLines are shared text helpers for those handlers.
''' </summary>
Public MustInherit Class BasePrinter
    Protected config As Config
    Protected order As Order

    Protected items As List(Of OrderItem)

    Public Sub New(config As Config, order As Order)
        Me.config = config
        Me.order = order
        Me.items = order.Items
    End Sub

    Protected MustOverride Sub PrintSingle()

    Protected MustOverride Sub PrintMultiple()

    Public Sub Print()
        If config.Multiple Then
            PrintMultiple()
        Else
            PrintSingle()
        End If
    End Sub

    ''' <summary>
    ''' Numbers longer than six characters lose their first six characters and then any leading
    ''' zeros, so "ABCDEF000123" becomes "123"; shorter numbers are returned unchanged.
    ''' </summary>
    Protected Function GetNumber(order As Order) As String
        Dim number As String = Utils.NVL(order.Number, "")
        If number.Length > 6 Then
            Return number.Substring(6).TrimStart("0"c)
        Else
            Return number
        End If
    End Function

    ''' <summary>
    ''' Greedy word wrap: the fit test counts the trailing space already on line plus one more. A
    ''' word too long for any line is cut into maxLength chunks. For example, maxLength 10 and "aa
    ''' bbbbbbbbbbbbb cc" give "aa", "bbbbbbbbbb", "bbb", "cc".
    ''' </summary>
    Protected Function GetLines(text As String, maxLength As Integer) As List(Of String)
        Dim lines As New List(Of String)
        Dim words As String() = text.Split(" "c)
        Dim line As String = String.Empty

        For Each word As String In words
            If line.Length + word.Length + 1 > maxLength Then
                If line <> String.Empty AndAlso word.Length + 1 > maxLength Then
                    lines.Add(line.Trim())
                    line = String.Empty
                End If
                If line = String.Empty Then
                    Dim i As Integer = 0
                    Dim chunk As String
                    Do While i < word.Length
                        chunk = word.Substring(i, Math.Min(maxLength, word.Length - i))
                        lines.Add(chunk.Trim())
                        i += chunk.Length
                    Loop
                Else
                    lines.Add(line.Trim())
                    line = word & " "
                End If
            Else
                line &= word & " "
            End If
        Next

        lines.Add(line.Trim())

        Return lines
    End Function

End Class
