Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Net
Imports System.Web


Partial Public Class tech
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Posts the sample's PDF as a URL-encoded form to mdiform.UploadURL, sets UploadStatus from
    ''' the reply text, then deletes the local PDF on every path, including after an exception.
    ''' </summary>
    Private Sub UpLoadPdf()
        Dim md5Obj As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim fileNamehash As String
        Dim fileNamebytes() As Byte = System.Text.Encoding.ASCII.GetBytes(TxtSid.Text)
        Dim fileNamehashBytes As Byte() = md5Obj.ComputeHash(fileNamebytes)
        Dim os As New System.Text.StringBuilder()

        ' Each hash byte becomes two lowercase hex digits, giving 32 characters; Mid keeps the
        ' first 10 as the file name that is sent.
        For i As Integer = 0 To fileNamehashBytes.Length - 1
            os.Append(fileNamehashBytes(i).ToString("x2"))
        Next
        fileNamehash = Mid(os.ToString(), 1, 10)

        Dim LabHash As String
        ' The same 10-character MD5 prefix is made for mdiform.SMSPDFFOLDER, which is also sent
        ' unhashed as lid.
        Dim LabBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(mdiform.SMSPDFFOLDER)
        Dim LabHashBytes As Byte() = md5Obj.ComputeHash(LabBytes)
        os = New System.Text.StringBuilder()

        For i As Integer = 0 To LabHashBytes.Length - 1
            os.Append(LabHashBytes(i).ToString("x2"))
        Next
        LabHash = Mid(os.ToString(), 1, 10)

        Try
            SampleID = TxtSid.Text
            Dim PdfData As String
            ' The path is Documents\CustomerName_TxtSid.pdf with slashes and backslashes stripped
            ' from the name; both File.Delete calls rebuild it, so all three expressions must stay
            ' identical.
            PdfData = GetFContent(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf")

            ' An empty result skips the POST, but the file is still deleted below.
            If PdfData <> "" Then
                Dim Params As New List(Of String())
                Dim p1 As String() = New String() {"lid", mdiform.SMSPDFFOLDER}
                Dim p2 As String() = New String() {"lcode", LabHash}
                Dim p3 As String() = New String() {"fname", fileNamehash}
                Dim p4 As String() = New String() {"fct", PdfData}

                Params.Add(p1)
                Params.Add(p2)
                Params.Add(p3)
                Params.Add(p4)
                Dim postData As String = ""
                For Each param As String() In Params
                    ' Only values are URL-encoded, and a trailing & is left, for example
                    ' lid=...&lcode=...&fname=...&fct=...&.
                    postData += param(0) + "=" + HttpUtility.UrlEncode(param(1)) + "&"
                Next


                Dim myUri As Uri = New Uri(mdiform.UploadURL)
                Dim myWebClient As WebClient = New WebClient()

                myWebClient.Headers("content-type") = "application/x-www-form-urlencoded"
                Dim postArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)

                Dim pData As Byte() = Encoding.UTF8.GetBytes(postData)

                Dim responseArray As Byte() = myWebClient.UploadData(myUri, "POST", postArray)

                ' Any reply other than "File Saved" or "Expired" also counts as success; its third
                ' |-separated field is shown as days left, so "a|b|15" shows 15.
                Dim result As String = System.Text.Encoding.Default.GetString(responseArray)
                If result = "File Saved" Then
                    UploadStatus = True
                ElseIf result = "Expired" Then
                    MsgBox("Your Online Subscription Expired !!!", MsgBoxStyle.Information)
                    UploadStatus = False
                Else
                    UploadStatus = True
                    MsgBox("Your Online Subscription Will Expire in " & result.Split("|")(2) & " Days !!!" & vbNewLine & "Please Renew Before Expiry", MsgBoxStyle.Information)
                End If

            End If

            File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf")

            StatusPanel.Visible = False
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' The PDF is deleted after an error too, so a retry needs the file written again.
            File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf")
            StatusPanel.Visible = False
        End Try
    End Sub


    Private Function SendRequest( _
        ByVal uri As Uri, _
        ByVal jsonDataBytes As Byte(), _
        ByVal contentType As String, _
        ByVal method As String _
        ) As String

        Dim req As WebRequest = WebRequest.Create(uri)
        ' ContentLength must be set before GetRequestStream, and the body is fully written before
        ' GetResponse sends the request and reads the whole reply as text.
        req.ContentLength = jsonDataBytes.Length
        req.ContentType = contentType
        req.Method = method
        Using stream = req.GetRequestStream()
            stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            stream.Close()
            Using responseStream = req.GetResponse().GetResponseStream()
                Using reader = New StreamReader(responseStream)
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Using
    End Function

End Class
