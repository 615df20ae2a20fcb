Imports System.Text

Namespace Global.ValtaTro.Pos

    ''' <summary>
    ''' The ESC M value of a font. Font4 is font A, 12 x 24 dots: 48 characters on 80 mm paper and
    ''' 32 on 58 mm, the widths that ReceiptPrinter lays out.
    ''' </summary>
    Public Enum Fonts As Byte
        Font4 = 0
    End Enum

    ''' <summary>
    ''' Builds an ESC/POS byte stream, its text encoded in the given code page, and sends it to the
    ''' named printer as one raw job through the print spooler (CUPS' lp).
    ''' </summary>
    Public Class Printer
        Private Const ESC As Byte = &H1B
        Private Const GS As Byte = &H1D

        ''' <summary>
        ''' ESC t values of the code pages that a receipt may be printed in.
        ''' </summary>
        Private Shared ReadOnly CodeTables As New Dictionary(Of String, Byte) From {
            {"IBM437", 0}, {"IBM850", 2}, {"IBM860", 3}, {"IBM863", 4}, {"IBM865", 5}}

        Private ReadOnly printerName As String
        Private ReadOnly documentName As String
        Private ReadOnly encoding As Encoding
        Private ReadOnly buffer As New List(Of Byte)

        Public Sub New(printerName As String, documentName As String, codePage As String)
            Me.printerName = printerName
            Me.documentName = documentName
            Me.encoding = Encoding.GetEncoding(codePage)
            ' ESC @ resets the printer, ESC t picks the code page.
            Command(ESC, &H40)
            Dim table As Byte
            If CodeTables.TryGetValue(codePage.ToUpper(), table) Then Command(ESC, &H74, table)
        End Sub

        Private Sub Command(ParamArray bytes As Byte())
            buffer.AddRange(bytes)
        End Sub

        Public Sub Append(text As String)
            buffer.AddRange(encoding.GetBytes(text))
        End Sub

        Public Sub NewLine()
            Command(&HA)
        End Sub

        Public Sub NewLines(count As Integer)
            For i As Integer = 1 To count
                NewLine()
            Next
        End Sub

        Public Sub SetLineHeight(height As Byte)
            Command(ESC, &H33, height)
        End Sub

        Public Sub AlignLeft()
            Command(ESC, &H61, 0)
        End Sub

        Public Sub AlignCenter()
            Command(ESC, &H61, 1)
        End Sub

        ''' <summary>
        ''' One line in bold.
        ''' </summary>
        Public Sub BoldMode(text As String)
            Command(ESC, &H45, 1)
            Append(text)
            Command(ESC, &H45, 0)
            NewLine()
        End Sub

        ''' <summary>
        ''' GS ! with characters twice as wide, as high as normal.
        ''' </summary>
        Public Sub DoubleWidth2()
            Command(GS, &H21, &H10)
        End Sub

        Public Sub NormalWidth()
            Command(GS, &H21, 0)
        End Sub

        ''' <summary>
        ''' One line in the given font.
        ''' </summary>
        Public Sub Font(text As String, state As Fonts)
            Command(ESC, &H4D, state)
            Append(text)
            NewLine()
        End Sub

        Public Sub FullPaperCut()
            Command(GS, &H56, 0)
        End Sub

        ''' <summary>
        ''' Sends the bytes as one raw job; a refusal of the spooler throws with its message.
        ''' </summary>
        Public Sub PrintDocument()
            Dim info As New ProcessStartInfo("lp", $"-d ""{printerName}"" -t ""{documentName}"" -o raw") With {
                .UseShellExecute = False,
                .RedirectStandardInput = True,
                .RedirectStandardError = True,
                .RedirectStandardOutput = True
            }
            Using lp As Process = Process.Start(info)
                Dim bytes As Byte() = buffer.ToArray()
                lp.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
                lp.StandardInput.Close()
                lp.StandardOutput.ReadToEnd()
                Dim errorText As String = lp.StandardError.ReadToEnd()
                lp.WaitForExit()
                If lp.ExitCode <> 0 Then Throw New InvalidOperationException($"lp {printerName}: {errorText.Trim()}")
            End Using
        End Sub
    End Class

End Namespace
