''' <summary>
''' Shows a short status message: Show(Message) puts the text in the label, displays the form, then
''' calls Application.DoEvents so the text is painted before the caller continues.
''' </summary>
Public Class frm_Status

    Public Overloads Sub Show(ByVal Message As String)
        lblStatus.Text = Message
        Show()
        Application.DoEvents()
    End Sub

    Private Sub frm_Status_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    Private Sub frm_Status_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub

    Private Sub frm_Status_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
