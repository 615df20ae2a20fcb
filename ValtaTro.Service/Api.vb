Imports GraphQL

''' <summary>
''' The API's mutations, as requests for GraphQLHttpClient.
''' </summary>
Public Class Mutation
    ''' <summary>
    ''' Builds the device-token mutation; the anonymous object becomes the request's variables, so
    ''' its property name apiKey must match $apiKey in the query text.
    ''' </summary>
    Public Shared Function GetToken(apiKey As String) As GraphQLRequest
        Return New GraphQLRequest("mutation getDeviceToken($apiKey: String!) { getDeviceToken(apiKey: $apiKey) { token } }", New With {apiKey})
    End Function
End Class

''' <summary>
''' Requests without variables, each created once and shared by every caller.
''' </summary>
Public Class Query
    Public Shared ReadOnly Property GetCategories As New GraphQLRequest("query getCategories { getCategories { id name } }")
    Public Shared ReadOnly Property GetChannels As New GraphQLRequest("query getChannels { getChannels { id name } }")
End Class

''' <summary>
''' Reply shapes: each wrapper's single property is named after the field under the reply's data,
''' which is how the JSON maps onto it.
''' </summary>
Public Class GetDeviceToken
    Public Property GetDeviceToken As DeviceToken
End Class

Public Class DeviceToken
    Public Property Token As String
End Class

Public Class Categories
    Public Property GetCategories As List(Of Category)
End Class

Public Class Channels
    Public Property GetChannels As List(Of Channel)
End Class

Public Class Category
    Public Property Id As String
    Public Property Name As String
End Class

Public Class Channel
    Public Property Id As String
    Public Property Name As String
End Class
