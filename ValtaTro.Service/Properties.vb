Imports Newtonsoft.Json

''' <summary>
''' The settings that the Manager and the service share, kept as JSON in settings.json beside the
''' executables (both stand in one folder).
''' </summary>
Public Class Properties
    Private Shared ReadOnly FilePath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Properties).Assembly.Location), "settings.json")

    Public Property ApiUrl As String
    Public Property ApiKey As String
    ''' <summary>
    ''' The wss:// URL of the onPrintOrder subscription.
    ''' </summary>
    Public Property RealtimeUrl As String
    Public Property Printers As New List(Of Config)

    ''' <summary>
    ''' Without a settings file yet, the settings are empty with no printers.
    ''' </summary>
    Public Shared Function Load() As Properties
        If Not IO.File.Exists(FilePath) Then Return New Properties()
        Return JsonConvert.DeserializeObject(Of Properties)(IO.File.ReadAllText(FilePath))
    End Function

    Public Sub Save()
        IO.File.WriteAllText(FilePath, JsonConvert.SerializeObject(Me, Formatting.Indented))
    End Sub
End Class
