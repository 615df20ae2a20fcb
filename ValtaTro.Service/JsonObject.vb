' Gives subclasses a ToString that returns their JSON, with dates as yyyy/MM/dd and any property
' named Id left out.
Imports Newtonsoft.Json

Public MustInherit Class JsonObject

    Public Overrides Function ToString() As String
        Dim settings As JsonSerializerSettings = New JsonSerializerSettings With {
            .DateFormatString = "yyyy/MM/dd",
            .ContractResolver = New JsonIgnoreResolver(New String() {"Id"})
        }
        Return JsonConvert.SerializeObject(Me, settings)
    End Function
End Class
