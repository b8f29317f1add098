' Fetches Url with the shared client and, on a success status code, stores the body bytes and
' media type in form fields.
Imports System.Net.Http
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Async Function GettingGoogleImage(Url) As Threading.Tasks.Task(Of Byte())
        response = client.GetAsync(Url).ConfigureAwait(False).GetAwaiter.GetResult
        If response.IsSuccessStatusCode Then
            ImageData = Await response.Content.ReadAsByteArrayAsync

            ' Set to Nothing when the response has no Content-Type header.
            ImageContentType = response.Content.Headers.ContentType?.MediaType
        End If
    End Function

End Class
