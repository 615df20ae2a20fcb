' Shared async helpers for HTTP GET, POST, PUT and DELETE calls. Each call opens a new HttpClient
' and sends the request. It passes the response to Validate, then deserializes the response body
' from JSON into the caller's type T. Validate turns any non-success status into an exception, so
' callers only get a value back for successful responses.
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports ValtaTro.Service

Public Class RestClient

    Public Shared Async Function [Get](Of T)(url As String) As Task(Of T)

        Using client As New HttpClient()

            Dim response As HttpResponseMessage = Await client.GetAsync(url)
            ' This must run before the body is read, so that an error payload is thrown instead of
            ' being deserialized as T.
            Await Validate(response)

            Dim responseBody As String = Await response.Content.ReadAsStringAsync()

            Return JsonConvert.DeserializeObject(Of T)(responseBody)

        End Using

    End Function

    Public Shared Async Function Post(Of T)(url As String, body As String, Optional contentType As String = "application/json") As Task(Of T)

        Using client As New HttpClient()

            Dim content As HttpContent = Nothing
            ' An empty or Nothing body sends the request with no content, so contentType is
            ' ignored in that case.
            If Not String.IsNullOrEmpty(body) Then

                content = New StringContent(body, Encoding.UTF8, contentType)

            End If

            Dim response As HttpResponseMessage = Await client.PostAsync(url, content)
            Await Validate(response)

            Dim responseBody As String = Await response.Content.ReadAsStringAsync()

            Return JsonConvert.DeserializeObject(Of T)(responseBody)

        End Using

    End Function

    Public Shared Async Function Put(Of T)(url As String, body As String, Optional contentType As String = "application/json") As Task(Of T)

        Using client As New HttpClient()

            Dim content As HttpContent = Nothing
            If Not String.IsNullOrEmpty(body) Then

                content = New StringContent(body, Encoding.UTF8, contentType)

            End If

            Dim response As HttpResponseMessage = Await client.PutAsync(url, content)
            Await Validate(response)

            Dim responseBody As String = Await response.Content.ReadAsStringAsync()

            Return JsonConvert.DeserializeObject(Of T)(responseBody)

        End Using

    End Function

    ''' <summary>
    ''' This sends an HTTP DELETE with no body, then handles the response the same way as Get.
    ''' </summary>
    Public Shared Async Function DeletePut(Of T)(url As String) As Task(Of T)

        Using client As New HttpClient()

            Dim response As HttpResponseMessage = Await client.DeleteAsync(url)
            Await Validate(response)

            Dim responseBody As String = Await response.Content.ReadAsStringAsync()

            Return JsonConvert.DeserializeObject(Of T)(responseBody)

        End Using

    End Function

    ''' <summary>
    ''' A successful response passes through untouched, so the caller can still read its content
    ''' afterwards.
    ''' </summary>
    Private Shared Async Function Validate(response As HttpResponseMessage) As Task

        If Not response.IsSuccessStatusCode Then

            Dim responseBody As String = Await response.Content.ReadAsStringAsync()

            ' With no error body to parse, a fixed message is thrown instead.
            If String.IsNullOrEmpty(responseBody) Then Throw New Exception("Амжилтгүй боллоо")

            Dim erresp As ErrorResponse = JsonConvert.DeserializeObject(Of ErrorResponse)(responseBody)

            ' Code and Message are joined by one space; for example, Code 404 and Message "Not
            ' found" give "404 Not found".
            Throw New Exception(erresp.Code & " " & erresp.Message)

        End If

    End Function

End Class
