' Stand-in for BASP21, the Windows COM mail component that the program creates with
' CreateObject("basp21"). It holds only ReadMail, the one member the program calls, and hands the
' MIME work to the MimeKit package.
Imports MimeKit

<System.Runtime.InteropServices.ProgId("basp21")>
Public Class basp21

    ''' <summary>
    ''' Reads the mail file mailFile, written in code page 932. names is a colon-separated list of
    ''' header names; the result holds for each of them, in order, "Name: decoded value", or the
    ''' requested name and a colon when the message has no such header. Then, unless "nobody" is
    ''' listed, "Body: " and the text body. Unless "nofile" is listed, every attachment is saved
    ''' into attachFolder.
    ''' </summary>
    Public Function ReadMail(ByVal mailFile As String, ByVal names As String, ByVal attachFolder As String) As Object
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim options As New ParserOptions
        options.CharsetEncoding = sjis
        Dim message As MimeMessage
        Using stream As System.IO.Stream = System.IO.File.OpenRead(mailFile)
            message = MimeMessage.Load(options, stream)
        End Using

        Dim result As New ArrayList
        Dim nameList As New ArrayList(Split(names, ":"))
        For Each name As String In nameList
            If name = "" OrElse name = "nobody" OrElse name = "nofile" Then Continue For
            Dim index As Integer = message.Headers.IndexOf(name)
            If index < 0 Then
                result.Add(name & ":")
            Else
                result.Add(message.Headers(index).Field & ": " & message.Headers(index).Value)
            End If
        Next

        If Not nameList.Contains("nobody") Then
            Dim body As String = ""
            Dim part As TextPart = message.BodyParts.OfType(Of TextPart)().FirstOrDefault(Function(p) Not p.IsAttachment)
            If Not part Is Nothing Then
                If part.ContentType.Charset Is Nothing Then
                    body = part.GetText("shift_jis")
                Else
                    body = part.Text
                End If
            End If
            result.Add("Body: " & body)
        End If

        If Not nameList.Contains("nofile") Then
            Dim count As Integer = 0
            For Each attachment As MimePart In message.Attachments.OfType(Of MimePart)()
                count += 1
                Dim fileName As String = If(attachment.FileName, "attach" & count)
                Using output As System.IO.Stream = System.IO.File.Create(System.IO.Path.Combine(attachFolder, System.IO.Path.GetFileName(fileName)))
                    attachment.Content.DecodeTo(output)
                End Using
            Next
        End If

        Return result.ToArray()
    End Function

End Class
