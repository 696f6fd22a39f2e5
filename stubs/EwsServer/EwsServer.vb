' Small working replacement for the company's EWS web service, which can't be had here. A SOAP 1.1
' server on 127.0.0.1 that answers the two calls of the program's EWS.Service proxy: UploadFile stores
' the file in the upload folder, MailGonder_2 delivers the mail with the stored files attached as an
' .eml file into the mail folder.
' Usage: EwsServer.exe [port] [upload folder] [mail folder]; by default 8741 and, beside the server,
' uploads/ and mail/.
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Xml.Linq

Module EwsServer

    ReadOnly Tempuri As XNamespace = "http://tempuri.org/"
    ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private uploadFolder As String
    Private mailFolder As String

    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), "8741")
        uploadFolder = Path.GetFullPath(If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "uploads")))
        mailFolder = Path.GetFullPath(If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mail")))
        Directory.CreateDirectory(uploadFolder)
        Directory.CreateDirectory(mailFolder)

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("EWS on http://127.0.0.1:" & port & "/ uploads: " & uploadFolder & " mail: " & mailFolder)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Dim request As XElement = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
                Dim result As Object
                Select Case request.Name.LocalName
                    Case "UploadFile" : result = UploadFile(request)
                    Case "MailGonder_2" : result = MailGonder_2(request)
                    Case Else : Throw New NotSupportedException(request.Name.LocalName)
                End Select
                Dim answer As New XDocument(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName),
                    New XElement(Soap + "Body", New XElement(Tempuri + (request.Name.LocalName & "Response"),
                        New XElement(Tempuri + (request.Name.LocalName & "Result"), result)))))
                context.Response.ContentType = "text/xml; charset=utf-8"
                answer.Save(context.Response.OutputStream)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        Loop
    End Sub

    ' Stores the bytes under the last part of the client's file name, in the sub-folder asked for,
    ' and returns the stored path; a failure returns a text starting with "Hata".
    Private Function UploadFile(ByVal request As XElement) As String
        Try
            Dim folder As String = Path.Combine(uploadFolder, request.Element(Tempuri + "folder").Value)
            Dim name As String = request.Element(Tempuri + "fileName").Value.Split("\"c, "/"c).Last()
            Directory.CreateDirectory(folder)
            Dim stored As String = Path.Combine(folder, name)
            File.WriteAllBytes(stored, Convert.FromBase64String(request.Element(Tempuri + "content").Value))
            Return stored
        Catch ex As Exception
            Return "Hata: " & ex.Message
        End Try
    End Function

    ' Writes the mail, with the stored files attached, into the mail folder as an .eml file.
    Private Function MailGonder_2(ByVal request As XElement) As Boolean
        Try
            Using message As New MailMessage(request.Element(Tempuri + "from").Value, request.Element(Tempuri + "to").Value,
                                             request.Element(Tempuri + "subject").Value, request.Element(Tempuri + "body").Value)
                For Each attachment As XElement In request.Element(Tempuri + "attachments").Elements()
                    message.Attachments.Add(New Attachment(attachment.Value))
                Next
                Dim client As New SmtpClient With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = mailFolder}
                client.Send(message)
                ' Mono's MailMessage.Dispose leaves the attachments' files open.
                For Each attachment As Attachment In message.Attachments
                    attachment.Dispose()
                Next
            End Using
            Return True
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function

End Module
