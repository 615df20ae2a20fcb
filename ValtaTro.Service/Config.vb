''' <summary>
''' Plain settings holders. In Config, BasePrinter.Print reads Multiple, and the label printers
''' match PaperSize against the printer's paper names. ConfigInput carries three strings, and
''' ErrorResponse serializes through JsonObject as "code" and "message".
''' </summary>
Public Class Config
    Public Property Id As String
    Public Property Printer As String
    Public Property ChannelId As String
    Public Property ChannelName As String
    Public Property CollectionId As String
    Public Property CollectionName As String
    Public Property Multiple As Boolean
    Public Property Type As PrinterType
    Public Property PaperSize As String
    Public Property WithPrice As Boolean
    Public Property WithSound As Boolean
    Public Property Active As Boolean
    Public Property FontSize As FontSize = FontSize.Normal

    Private _printerWidth As Integer = 80
    Public Property PrinterWidth As Integer
        Get
            Return _printerWidth
        End Get
        Set(value As Integer)
            ' Only 58 and 80 are kept; any other value, such as 0 or 76, silently becomes 80,
            ' which is also the default.
            If value = 58 OrElse value = 80 Then
                _printerWidth = value
            Else
                _printerWidth = 80
            End If
        End Set
    End Property
End Class

Public Class ConfigInput
    Public Property Printer As String
    Public Property Channel As String
    Public Property Collection As String
End Class


Public Class ErrorResponse
    Inherits JsonObject
    <Newtonsoft.Json.JsonProperty("code")>
    Public Property Code As String
    <Newtonsoft.Json.JsonProperty("message")>
    Public Property Message As String

    Public Sub New(code As String, message As String)
        Me.Code = code
        Me.Message = message
    End Sub
End Class
