' Small working replacement for the multipart/form-data upload class that UploadToClubLog uses;
' the original library is not served by any package registry.

Imports System.IO
Imports System.Net
Imports System.Text

Namespace norvanco.http

    ''' <summary>
    ''' setField only queues fields in call order, and sendFile then builds the whole body in memory
    ''' (fields first, the file part last, the closing boundary after) and posts it with an exact
    ''' Content-Length. A WebException without a response still propagates to the caller.
    ''' </summary>
    Public Class MultipartForm

        Private ReadOnly Url As String
        Private ReadOnly Fields As New List(Of KeyValuePair(Of String, String))

        Public Sub New(ByVal url As String)
            Me.Url = url
        End Sub

        Public Sub setField(ByVal name As String, ByVal value As String)
            Fields.Add(New KeyValuePair(Of String, String)(name, value))
        End Sub

        ''' <summary>
        ''' Posts the fields and the file as multipart/form-data and sets Common.ResponseStr to the
        ''' HTTP status code, a space and the reply body, for error statuses too.
        ''' </summary>
        Public Sub sendFile(ByVal fieldName As String, ByVal filePath As String)
            Dim Boundary As String = "----------" & DateTime.Now.Ticks.ToString("x")
            Dim Body As New MemoryStream
            Dim Head As New StringBuilder
            For Each Field In Fields
                Head.Append("--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""" & Field.Key & """" & vbCrLf & vbCrLf & Field.Value & vbCrLf)
            Next
            Head.Append("--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fieldName & """; filename=""" & Path.GetFileName(filePath) & """" & vbCrLf)
            Head.Append("Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            Dim Bytes() As Byte = Encoding.UTF8.GetBytes(Head.ToString)
            Body.Write(Bytes, 0, Bytes.Length)
            Bytes = File.ReadAllBytes(filePath)
            Body.Write(Bytes, 0, Bytes.Length)
            Bytes = Encoding.UTF8.GetBytes(vbCrLf & "--" & Boundary & "--" & vbCrLf)
            Body.Write(Bytes, 0, Bytes.Length)

            Dim Request = CType(WebRequest.Create(Url), HttpWebRequest)
            Request.Method = "POST"
            Request.ContentType = "multipart/form-data; boundary=" & Boundary
            Request.ContentLength = Body.Length
            Using RequestStream As Stream = Request.GetRequestStream()
                Body.WriteTo(RequestStream)
            End Using

            Dim Response As HttpWebResponse
            Try
                Response = CType(Request.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                Response = CType(ex.Response, HttpWebResponse)
            End Try
            Using Reader As New StreamReader(Response.GetResponseStream())
                Common.ResponseStr = CInt(Response.StatusCode).ToString & " " & Reader.ReadToEnd()
            End Using
            Response.Close()
        End Sub

    End Class

End Namespace
