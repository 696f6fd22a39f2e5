Imports System.IO

' Runs against the EWS server replacement, started with its upload and mail folders in EWS_UPLOADS and
' EWS_MAIL.
Public Class GonderTests
    Inherits FormDriver

    ''' <summary>
    ''' The server's upload folder; the test expects the uploaded file directly inside it, under the
    ''' file's own name.
    ''' </summary>
    Private ReadOnly uploads As String = Environment.GetEnvironmentVariable("EWS_UPLOADS")
    ''' <summary>
    ''' A random name keeps uploads and mails from different tests apart, which the Single lookup on
    ''' the mail folder relies on.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")

    Public Sub New()
        ' The content is one barcode;quantity line, whose base64 text is later searched for in the
        ' mail.
        IO.File.WriteAllText(file, "8690001;3")
        frm.TabControl1.SelectedIndex = 1
        ' The description ends up in the mail subject, after "Mal Kabul - ".
        frm.txtAciklama.Text = "deneme"
    End Sub

    <Fact>
    Public Sub Send_UploadsFileAndMailsItToIniAddress()
        ' This document type gives the "Mal Kabul" subject; without any selection the send is
        ' refused, as the next test shows.
        frm.cmbDurum.SelectedIndex = 3
        ' The file path answers the file dialog, and the only message box must report the mail as
        ' sent.
        Assert.Equal({"Mail gönderildi!"}, Answering(Sub() frm.btnGonder.PerformClick(), file))
        Assert.Equal("8690001;3", IO.File.ReadAllText(Path.Combine(uploads, Path.GetFileName(file))))
        ' The mail folder may hold mails from other tests, so Single picks the one whose text
        ' names this file.
        Dim mail As String = Directory.GetFiles(Environment.GetEnvironmentVariable("EWS_MAIL"), "*.eml").
            Select(AddressOf IO.File.ReadAllText).Single(Function(text) text.Contains(Path.GetFileName(file)))
        Assert.Contains("To: sayim@shop.example", mail)
        Assert.Contains("Subject: Mal Kabul - deneme", mail)
        ' The attachment sits base64-encoded in the .eml, so its content is checked by that text.
        Assert.Contains(Convert.ToBase64String(IO.File.ReadAllBytes(file)), mail)
    End Sub

    <Fact>
    Public Sub Send_RefusesMissingDocumentType()
        Assert.Equal({"Belge türü seçiniz!"}, Answering(Sub() frm.btnGonder.PerformClick(), file))
    End Sub

    <Fact>
    Public Sub Send_ReportsUploadThatServerRefuses()
        ' A directory under the target name makes the server's write fail, so it returns a text
        ' starting with "Hata", which the form shows after the path and " yüklenemedi.".
        Directory.CreateDirectory(Path.Combine(uploads, Path.GetFileName(file)))
        frm.cmbDurum.SelectedIndex = 0
        Dim messages = Answering(Sub() frm.btnGonder.PerformClick(), file)
        Assert.Single(messages)
        Assert.StartsWith(file & " yüklenemedi.Hata", messages(0))
    End Sub
End Class
