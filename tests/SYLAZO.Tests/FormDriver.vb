Imports System.Reflection

' Drives a frm_Sayim as its user would: raises the key events its controls get from the keyboard, and
' answers the message boxes and file dialogs it opens from a timer that ticks inside their modal loop.
Public MustInherit Class FormDriver
    Implements IDisposable

    Protected ReadOnly frm As New frm_Sayim

    Protected Sub New()
        frm.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    Protected Shared Sub Raise(ByVal target As Control, ByVal raiser As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(raiser, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Protected Shared Sub Press(ByVal target As Control, ByVal key As Keys, Optional ByVal down As Boolean = False)
        Raise(target, If(down, "OnKeyDown", "OnKeyUp"), New KeyEventArgs(key))
    End Sub

    Protected Sub Scan(ByVal barcode As String)
        frm.txtBarkod.Text = barcode
        Press(frm.txtBarkod, Keys.Enter)
    End Sub

    Protected Sub Count(ByVal barcode As String, ByVal quantity As String)
        Scan(barcode)
        frm.txtMiktar.Text = quantity
        Press(frm.txtMiktar, Keys.Enter)
    End Sub

    Protected ReadOnly Property Rows As DataTable
        Get
            Return CType(frm.grdListe.DataSource, DataView).Table
        End Get
    End Property

    ' Runs the action. Each modal window it opens takes the next reply: a DialogResult for a message box,
    ' a file path for a file dialog; a message box with no reply left is closed with OK. Returns the
    ' texts of the message boxes.
    Protected Shared Function Answering(ByVal action As Action, ParamArray replies() As Object) As List(Of String)
        Dim messages As New List(Of String)
        Dim pending As New Queue(Of Object)(replies)
        Dim answered As New HashSet(Of Form)
        Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each window As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Not window.Modal OrElse Not window.Visible OrElse Not answered.Add(window) Then Continue For
                        Dim reply As Object = If(pending.Count > 0, pending.Dequeue(), DialogResult.OK)
                        If window.GetType().Name = "MessageBoxForm" Then
                            messages.Add(CStr(window.GetType().GetField("msgbox_text", Hidden).GetValue(window)))
                            window.DialogResult = If(TypeOf reply Is DialogResult, reply, DialogResult.OK)
                        Else
                            Dim dialog As Object = window.GetType().GetField("owner", Hidden).GetValue(window)
                            CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox).Text = CStr(reply)
                            CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dialog), Button).PerformClick()
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return messages
    End Function

End Class
