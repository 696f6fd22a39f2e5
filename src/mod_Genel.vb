' Holds shared settings and helpers. IniDosyaOku reads URL1, Mail, User and Pass from EBI.ini into
' the module fields, then calls WebServiceTanimla, which rebuilds the shared web service client
' from those fields, so the file must be read before the client has its URL and credentials.
Imports System.Drawing
Imports System.IO
Module mod_Genel

    Public pstrURL As String
    Public pstrMail As String
    Public pstrUser As String
    Public pstrPass As String

    Public pclrAlternate As Color = Color.FromArgb(&HE6, &HE6, &HE6)
    Public frmStatusMessage As New frm_Status
    Public FenbedorWebService As New EWS.Service

    Public Function DegerGetir(ByVal objDeger As Object) As Object
        If objDeger Is DBNull.Value Then
            Return ""
        Else
            Return objDeger
        End If
    End Function
    Public Function RestrictTxtDecimal(ByVal intKeyCode As Integer) As Boolean
        ' Returns False (allow) only for digits 0–9 (codes 48–57), comma (44) and backspace (8);
        ' for example, code 46 for a period returns True.
        If (intKeyCode >= 48 And intKeyCode <= 57) Or (intKeyCode = 44) Or intKeyCode = 8 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub WebServiceTanimla()
        'Uzak Sunucudaki WebServisileri Tanımlamak İçin
        Try
            FenbedorWebService = New EWS.Service
            'kullanıcı adı ve parola EBI.ini'deki User ve Pass satırlarından gelir
            FenbedorWebService.Credentials = New Net.NetworkCredential(pstrUser, pstrPass)
            ' 1800000 milliseconds is 30 minutes.
            FenbedorWebService.Timeout = 1800000
            FenbedorWebService.Url = pstrURL
        Catch ex As Exception
            If MsgBox("Hata! Blok:Sunucu Tanımla" & vbCrLf & _
                             "Mesaj:" & ex.Message, MsgBoxStyle.Critical, "HATA") = MsgBoxResult.Ok Then
                Application.Exit()
            End If
        End Try
    End Sub

    Public Sub IniDosyaOku()
        Dim SR As StreamReader
        Dim strSatir As String = Nothing
        SR = File.OpenText(GetBackUpDirectory() & "\EBI.ini")

        While SR.Peek >= 0
            strSatir = SR.ReadLine()

            ' Each line is matched on its first four characters and its value is taken from
            ' character 8 on, so "URL1 = value" yields "value"; a later matching line overwrites
            ' an earlier one.
            If Mid(strSatir, 1, 4) = "URL1" Then pstrURL = Mid(strSatir, 8)
            If Mid(strSatir, 1, 4) = "Mail" Then pstrMail = Mid(strSatir, 8)
            If Mid(strSatir, 1, 4) = "User" Then pstrUser = Mid(strSatir, 8)
            If Mid(strSatir, 1, 4) = "Pass" Then pstrPass = Mid(strSatir, 8)
        End While
        SR.Close()

        WebServiceTanimla()

    End Sub

    Public Function GetCurrentDirectory() As String
        Return GetBackUpDirectory() & "\FENBEDOR"
    End Function
    Public Function GetBackUpDirectory() As String
        ' Uses \Nand\BACKUP when a \Nand directory exists, otherwise \BACKUP; the INI path and
        ' GetCurrentDirectory are both built on this result.
        If Directory.Exists("\Nand") Then
            Return "\Nand\BACKUP"
        Else
            Return "\BACKUP"
        End If
    End Function

End Module
