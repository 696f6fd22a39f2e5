Imports System.IO

Public Class SayimTests
    Inherits FormDriver

    ''' <summary>
    ''' No extension: the Save tests expect the program to append ".txt" itself.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    <Fact>
    Public Sub Start_ReadsIniAndPreparesTheCount()
        ' Only the FormDriver constructor has run, so showing the form must already have set these
        ' values.
        Assert.Equal("http://127.0.0.1:8741/Service.asmx", FenbedorWebService.Url)
        Assert.Equal("sayim@shop.example", pstrMail)
        Assert.Equal("SAYIM", frm.grdTableStyle.MappingName)
        Assert.Equal(2, frm.grdTableStyle.GridColumnStyles.Count)
        ' The label reads "Satır:<rows> - Miktar:<total> ", with a trailing space and a comma as
        ' decimal separator.
        Assert.Equal("Satır:0 - Miktar:0 ", frm.lblToplamMiktar.Text)

        ' The web service's account comes from EBI.ini, where a later line wins.
        Dim ini As String = GetBackUpDirectory() & "\EBI.ini"
        ' The original text is kept so the file can be restored before the asserts, which leaves
        ' it unchanged even if they fail.
        Dim given As String = IO.File.ReadAllText(ini)
        ' These lines come after any User and Pass already in the file, so they must be the ones
        ' that win.
        IO.File.AppendAllText(ini, "User = sayim" & vbCrLf & "Pass = gizli" & vbCrLf)
        IniDosyaOku()
        IO.File.WriteAllText(ini, given)
        Dim account = CType(FenbedorWebService.Credentials, Net.NetworkCredential)
        Assert.Equal({"sayim", "gizli"}, {account.UserName, account.Password})
    End Sub

    <Fact>
    Public Sub CountBarcode_AddsRowOrQuantityOntoSameBarcode()
        Count("8690001", "3")
        Count("8690002", "1")
        ' 3 and 2,5 on the same barcode make one row of 5,5; with 8690002's 1 that gives 2 rows
        ' and a total of 6,5.
        Count("8690001", "2,5")
        Assert.Equal(5.5, Rows.Rows.Find("8690001")("MIKTAR"))
        Assert.Equal("Satır:2 - Miktar:6,5 ", frm.lblToplamMiktar.Text)
    End Sub

    <Fact>
    Public Sub AutomaticQuantity_HidesPanelsAndAddsOnePerScan()
        ' Checking the box hides both panels; each scan then adds 1 without any quantity being
        ' entered.
        frm.chkMiktar.CheckState = CheckState.Checked
        Assert.False(frm.pnlMiktar.Visible)
        Assert.False(frm.pnlIslemler.Visible)
        Scan("8690001")
        Scan("8690001")
        Assert.Equal(2.0, Rows.Rows.Find("8690001")("MIKTAR"))
        Assert.Equal("Satır:1 - Miktar:2 ", frm.lblToplamMiktar.Text)
    End Sub

    <Fact>
    Public Sub RemoveQuantity_LowersRowAndRefusesNotSmallerThanRow()
        Count("8690001", "5")
        Scan("8690001")
        frm.txtMiktar.Text = "2"
        ' 5 minus 2 leaves 3 on the same row.
        frm.btnCikar.PerformClick()
        Assert.Equal(3.0, Rows.Rows.Find("8690001")("MIKTAR"))
        Assert.Equal("Satır:1 - Miktar:3 ", frm.lblToplamMiktar.Text)

        Scan("8690001")
        frm.txtMiktar.Text = "3"
        ' F1 on the quantity box also removes, but 3 is not smaller than the row's 3, so it is
        ' refused and the row stays at 3.
        Dim messages = Answering(Sub() Press(frm.txtMiktar, Keys.F1))
        Assert.Equal({"Çıkartılacak miktar mevcut miktardan küçük olmalıdır."}, messages)
        Assert.Equal(3.0, Rows.Rows.Find("8690001")("MIKTAR"))
    End Sub

    <Fact>
    Public Sub DeleteRow_AfterConfirm()
        Count("8690001", "5")
        Count("8690002", "2")
        Scan("8690001")
        ' F2 asks for confirmation first; the Yes reply deletes the row, leaving 8690002 with 2.
        Dim messages = Answering(Sub() Press(frm.txtMiktar, Keys.F2), DialogResult.Yes)
        Assert.Equal({"8690001 silinsin mi?"}, messages)
        Assert.False(Rows.Rows.Contains("8690001"))
        Assert.Equal("Satır:1 - Miktar:2 ", frm.lblToplamMiktar.Text)
    End Sub

    <Fact>
    Public Sub ClearBarcode_ResetsEntryAndAddsNothing()
        Scan("8690001")
        frm.txtMiktar.Text = "4"
        ' Clearing resets the quantity to 1 and disables the operations panel without adding a
        ' row.
        frm.btnBarkodTemizle.PerformClick()
        Assert.Equal("", frm.txtBarkod.Text)
        Assert.Equal("1", frm.txtMiktar.Text)
        Assert.False(frm.pnlIslemler.Enabled)
        Assert.Equal(0, Rows.Rows.Count)
    End Sub

    <Fact>
    Public Sub Save_WritesBarcodeQuantityLinesToTxt()
        Count("8690001", "3")
        Count("8690002", "2,5")
        ' Mono's dialog would add the extension itself; the program adds it where the dialog does not.
        frm.savefd.AddExtension = False
        ' The path answers the save dialog, and OK closes the message box that follows.
        Answering(Sub() frm.btnSakla.PerformClick(), file, DialogResult.OK)
        Assert.Equal({"8690001;3", "8690002;2,5"}, IO.File.ReadAllLines(file & ".txt"))
    End Sub

    <Fact>
    Public Sub Save_ReportsWriteErrorAndStaysUnsaved()
        Count("8690001", "3")
        frm.savefd.AddExtension = False
        Dim messages As List(Of String)
        ' Holding the .txt file open makes the program's write fail; the error is the last message
        ' box.
        Using IO.File.Create(file & ".txt")
            messages = Answering(Sub() frm.btnSakla.PerformClick(), file, DialogResult.OK)
        End Using
        Assert.StartsWith("Hata:", messages.Last())
        ' Even after the failure, the status window is hidden and the default cursor is back.
        Assert.False(frmStatusMessage.Visible)
        Assert.Equal(Cursors.Default, Cursor.Current)
        ' New still asks to save, which shows that the failed save left the rows unsaved.
        messages = Answering(Sub() frm.btnYeni.PerformClick(), DialogResult.No)
        Assert.Equal({"Henüz kaydedilmemiş. Kaydedilsin mi?"}, messages)
    End Sub

    <Fact>
    Public Sub Open_LoadsLinesWithTotal()
        IO.File.WriteAllLines(file & ".txt", {"8690001;3", "8690002;2,5"})
        Answering(Sub() frm.btnAc.PerformClick(), file & ".txt")
        Assert.Equal(2.5, Rows.Rows.Find("8690002")("MIKTAR"))
        Assert.Equal("Satır:2 - Miktar:5,5 ", frm.lblToplamMiktar.Text)
    End Sub

    <Fact>
    Public Sub Open_BadLineStopsWithMessageAndKeepsWhatWasRead()
        ' The second line has no ";quantity", so reading stops there: the first row stays and the
        ' third line is never read.
        IO.File.WriteAllLines(file & ".txt", {"8690001;3", "8690002", "8690003;1"})
        Dim messages = Answering(Sub() frm.btnAc.PerformClick(), file & ".txt")
        Assert.Single(messages)
        Assert.StartsWith("Hata:", messages(0))
        Assert.Equal(1, Rows.Rows.Count)
        Assert.Equal("Satır:1 - Miktar:3 ", frm.lblToplamMiktar.Text)
    End Sub

    <Fact>
    Public Sub NewCount_AsksToSaveUnsavedRowsThenClears()
        Count("8690001", "3")
        ' No discards the rows without saving them.
        Dim messages = Answering(Sub() frm.btnYeni.PerformClick(), DialogResult.No)
        Assert.Equal({"Henüz kaydedilmemiş. Kaydedilsin mi?"}, messages)
        Assert.Equal(0, Rows.Rows.Count)
        Assert.Equal("Satır:0 - Miktar:0 ", frm.lblToplamMiktar.Text)
    End Sub

    <Fact>
    Public Sub Exit_AsksToConfirmThenToSaveAndCloses()
        Count("8690001", "3")
        ' F3 as a key-down on the form itself asks to exit; No keeps the form open.
        Dim messages = Answering(Sub() Press(frm, Keys.F3, down:=True), DialogResult.No)
        Assert.Equal({"Çıkmak istediğinize emin misiniz?"}, messages)
        Assert.True(frm.Visible)

        frm.TabControl1.SelectedIndex = 1
        ' On the second tab, Yes confirms the exit and No declines saving, after which the form is
        ' closed and disposed.
        messages = Answering(Sub() frm.btnCikis2.PerformClick(), DialogResult.Yes, DialogResult.No)
        Assert.Equal({"Çıkmak istediğinize emin misiniz?", "Henüz kaydedilmemiş. Kaydedilsin mi?"}, messages)
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub QuantityEntry_KeepsToTheRules()
        Scan("8690001")
        ' The characters are '5', ',', 'x' and backspace; only 'x' is refused by being marked
        ' Handled.
        For Each key As Char In "5,x" & ChrW(8)
            Dim press As New KeyPressEventArgs(key)
            Raise(frm.txtMiktar, "OnKeyPress", press)
            Assert.Equal(key = "x"c, press.Handled)
        Next
        ' The text is corrected as it changes: empty becomes "1", a leading zero is dropped, and a
        ' second comma is removed.
        frm.txtMiktar.Text = ""
        Assert.Equal("1", frm.txtMiktar.Text)
        frm.txtMiktar.Text = "05"
        Assert.Equal("5", frm.txtMiktar.Text)
        frm.txtMiktar.Text = "1,5,"
        Assert.Equal("1,5", frm.txtMiktar.Text)
        Assert.True(frm.btnEkle.Enabled)
        frm.txtMiktar.Text = "0"
        ' A zero quantity disables the add button.
        Assert.False(frm.btnEkle.Enabled)
    End Sub

    <Fact>
    Public Sub QuantityEntry_RefusesZeroAndBadText()
        Scan("8690001")
        frm.txtMiktar.Text = "0"
        ' Enter with zero, and then with text that is not a number, each shows its own message,
        ' and no row is added.
        Assert.Equal({"Miktar sıfır olamaz."}, Answering(Sub() Press(frm.txtMiktar, Keys.Enter)))
        frm.txtMiktar.Text = "abc"
        Assert.Equal({"Hatalı miktar girişi."}, Answering(Sub() Press(frm.txtMiktar, Keys.Enter)))
        Assert.Equal(0, Rows.Rows.Count)
    End Sub
End Class
