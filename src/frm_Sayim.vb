' Runs a barcode stock-count screen: scanned barcodes and their quantities are kept in a one-table
' DataSet keyed on the barcode, shown in a grid, and totalled in dblToplamMiktar. A scan first
' goes through ListedeVarYok, which finds or creates the current row dr. Button_Ekle, Button_Cikar
' or Button_Sil then change that row and keep the running total in step. Counts are loaded from
' and saved to semicolon-separated text files, and blnSaklandi tracks unsaved changes so that new,
' open and exit can offer to save first. A chosen file can also be uploaded and sent as a mail
' attachment through a web service.
Imports System.IO
Imports System.Net

Public Class frm_Sayim

    ''' <summary>
    ''' True when the grid matches the last file written or opened. Each add, subtract or delete
    ''' sets it back to False, and SaklandiKontrol reads it.
    ''' </summary>
    Private blnSaklandi As Boolean = False
    ''' <summary>
    ''' Set by Temizle and Button_Ac, but not read anywhere in this form.
    ''' </summary>
    Private blnYeni As Boolean = False
    Private dsSayim As DataSet
    ''' <summary>
    ''' Running sum of every MIKTAR in the table. It is updated incrementally on each change rather
    ''' than recomputed, so each edit path must subtract what it removes.
    ''' </summary>
    Private dblToplamMiktar As Double = 0
    ''' <summary>
    ''' Mirrors chkMiktar. When True, a scanned barcode is added at once with quantity 1, and the
    ''' quantity panel stays hidden.
    ''' </summary>
    Private blnMiktarOtomatik As Boolean = False
    Private strStokKodu As String = ""
    ''' <summary>
    ''' Filled from the DNS host name when the form is constructed.
    ''' </summary>
    Private strDeviceName As String = DeviceName()

    Private blnListedeVar As Boolean = False
    ''' <summary>
    ''' Current row for the last scanned barcode. It is either a row found in the table or a
    ''' detached NewRow, and ListedeVarYok decides which. Button_Ekle, Button_Cikar and Button_Sil
    ''' all act on it.
    ''' </summary>
    Private dr As DataRow

    Private Sub frm_Sayim_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.F3
                Button_Cikis()
                Exit Sub
        End Select
    End Sub

    Private Sub frm_Sayim_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters here: the grid style must exist before the table is bound, and Temizle
        ' calls dsSayim.Clear, so the DataSet must already be built.
        IniDosyaOku()
        GridKolonHazirla()
        DatasetTabloHazirlaSayim()
        Temizle()
    End Sub

    ''' <summary>
    ''' Resets the whole count. btnSakla is disabled here because ToplamMiktarGoster only ever
    ''' enables it.
    ''' </summary>
    Private Sub Temizle()

        txtAciklama.Text = ""
        dblToplamMiktar = 0
        blnSaklandi = False
        blnYeni = True
        btnSakla.Enabled = False
        dsSayim.Clear()
        ToplamMiktarGoster()
        BarkodTemizle()
    End Sub

    ''' <summary>
    ''' Prepares for the next scan: it drops the current row, resets the quantity to 1, locks the
    ''' action panels until a barcode is entered, and returns focus to the barcode box.
    ''' </summary>
    Private Sub BarkodTemizle()
        dr = Nothing
        blnListedeVar = False
        txtBarkod.Text = ""
        txtMiktar.Text = 1
        lblOncekiMiktar.Text = ""
        pnlIslemler.Enabled = False
        pnlMiktar.Enabled = False
        cmbDurum.Enabled = True
        ' In automatic mode the quantity and action panels stay hidden, so each scan counts as one
        ' unit.
        pnlMiktar.Visible = Not (blnMiktarOtomatik)
        pnlIslemler.Visible = Not (blnMiktarOtomatik)
        Me.txtBarkod.Focus()
    End Sub

    Private Sub GridKolonHazirla()
        Try
            grdTableStyle.GridColumnStyles.Clear()
            Dim TStyle1 As New DataGridCustomColumns.DataGridCustomTextBoxColumn
            With TStyle1
                .Owner = grdListe
                .HeaderText = "Barkod"
                .MappingName = "BARKOD"
                ' Columns take half and a quarter of the grid width, for example 120 and 60 pixels
                ' on a 240-pixel grid.
                .Width = grdListe.Width * 50 / 100
                .AlternatingBackColor = pclrAlternate
                .ReadOnly = True
            End With
            grdTableStyle.GridColumnStyles.Add(TStyle1)

            Dim TStyle2 As New DataGridCustomColumns.DataGridCustomTextBoxColumn
            With TStyle2
                .Owner = grdListe
                .HeaderText = "Miktar"
                .MappingName = "MIKTAR"
                .Format = "#,##0.00"
                .Width = grdListe.Width * 25 / 100
                .Alignment = HorizontalAlignment.Right
                .AlternatingBackColor = pclrAlternate
                .ReadOnly = True
            End With
            grdTableStyle.GridColumnStyles.Add(TStyle2)

            ' Must equal the table name SAYIM, or the grid ignores these column styles.
            grdTableStyle.MappingName = "SAYIM"
        Catch ex As Exception
            MsgBox("Hata! Blok:GridKolonHazirla" & vbCrLf & "Mesaj:" & ex.Message, MsgBoxStyle.Critical, "HATA")
        End Try
    End Sub


    Private Sub DatasetTabloHazirlaSayim()
        Try
            dsSayim = New DataSet()
            dsSayim.Tables.Add("SAYIM")

            With dsSayim.Tables("SAYIM")
                Dim colBarkod As DataColumn = .Columns.Add("BARKOD", System.Type.GetType("System.String"))
                colBarkod.DefaultValue = ("")
                Dim colMiktar As DataColumn = .Columns.Add("MIKTAR", System.Type.GetType("System.Double"))
                colMiktar.DefaultValue = (0)
                ' The barcode primary key lets ListedeVarYok use Rows.Contains and Rows.Find. It
                ' also makes Rows.Add throw on a repeated barcode, which is why a duplicate line
                ' in an opened file stops the load.
                .PrimaryKey = New System.Data.DataColumn() {.Columns("BARKOD")}
            End With

            Dim dvOrder As DataView = dsSayim.Tables(0).DefaultView
            ' Blocks deleting rows from the grid itself, so deletions go only through Button_Sil,
            ' which also corrects the total.
            dvOrder.AllowDelete = False
            grdListe.DataSource = dvOrder
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Hata! Blok:DatasetTabloHazirlaSayim" & vbCrLf & "Mesaj:" & ex.Message, MsgBoxStyle.Critical, "HATA")
        End Try
    End Sub

    Private Sub btnAc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAc.Click
        Button_Ac()
    End Sub

    Private Sub Button_Ac()
        ' Offers to save the current unsaved list before it is replaced.
        SaklandiKontrol()

        Dim strFilePath As String = ""

        If openfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.inputPanel1.Enabled = False
            strFilePath = openfd.FileName
        End If

        If strFilePath = "" Then Return

        Temizle()
        Cursor.Current = Cursors.WaitCursor
        frmStatusMessage.Show("Lütfen bekleyiniz...")
        ' These flags are set after Temizle, which resets them, so a freshly loaded file counts as
        ' already saved.
        blnYeni = False
        blnSaklandi = True

        Dim myStreamReader As StreamReader = Nothing
        Try
            myStreamReader = File.OpenText(strFilePath)
            Dim strKayit As String
            Dim strDizi() As String
            Dim drAdd As DataRow

            dblToplamMiktar = 0
            ' Each line is read as barcode;quantity, for example "8690001;2,5". Lines whose first
            ' field is blank are skipped. A line without a second field, a quantity that CDbl
            ' cannot parse, or a barcode already loaded throws, and the rows read up to that point
            ' stay in the table.
            While (myStreamReader.Peek() >= 0)
                strKayit = myStreamReader.ReadLine
                strDizi = strKayit.Split(";")
                If strDizi(0).Trim.Length > 0 Then
                    drAdd = dsSayim.Tables(0).NewRow
                    drAdd("BARKOD") = strDizi(0).Trim
                    drAdd("MIKTAR") = CDbl(strDizi(1).Trim)
                    dsSayim.Tables(0).Rows.Add(drAdd)
                    dblToplamMiktar = dblToplamMiktar + drAdd("MIKTAR")
                    ToplamMiktarGoster()
                End If
            End While

            myStreamReader.Close()
        Catch ex As Exception
            frmStatusMessage.Hide()
            Cursor.Current = Cursors.Default
            MsgBox("Hata:" & ex.Message, MsgBoxStyle.Critical, "UYARI")
            If (Not myStreamReader Is Nothing) Then
                myStreamReader.Close()
            End If
        End Try
        frmStatusMessage.Hide()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnBarkodTemizle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBarkodTemizle.Click
        BarkodTemizle()
    End Sub

    Private Sub btnEkle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEkle.Click
        Button_Ekle()
    End Sub

    ''' <summary>
    ''' Returns True only when txtMiktar parses to a non-zero number. Otherwise it shows why and
    ''' puts the focus back on the quantity box.
    ''' </summary>
    Private Function MiktarKontrol() As Boolean
        Dim blnReturn As Boolean = False
        Try
            blnReturn = (Convert.ToDouble(txtMiktar.Text) <> 0)
        Catch ex As Exception
            MsgBox("Hatalı miktar girişi.", MsgBoxStyle.Exclamation, "UYARI")
            txtMiktar.Focus()
            Return False
        End Try
        If blnReturn = False Then
            MsgBox("Miktar sıfır olamaz.", MsgBoxStyle.Exclamation, "UYARI")
            txtMiktar.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds the entered quantity to the row chosen by ListedeVarYok. If the row already exists, its
    ''' old quantity is taken out of the total and the merged value is put back. For example, with a
    ''' total of 12, an existing row at 5 and an entry of 3, the total goes 12 → 7, the row becomes
    ''' 8, and the total ends at 15.
    ''' </summary>
    Private Sub Button_Ekle()
        If MiktarKontrol() = False Then Return

        Dim dblMiktar As Double = Convert.ToDouble(txtMiktar.Text.Trim)

        Cursor.Current = Cursors.WaitCursor

        Try
            blnSaklandi = False
            If blnListedeVar = True Then
                ':Listede mevcut bu üründen dr row içindeki miktar çıkarılır.
                dblToplamMiktar = dblToplamMiktar - dr("MIKTAR")
                ':Mevcut satır ile yeni girilen değer toplanılır.
                dblMiktar = dblMiktar + dr("MIKTAR")
                ':Yeni row atanır.
                dr("MIKTAR") = dblMiktar
            Else
                ':Listede mevcut değil ise yeni ürün eklenir.
                dr("BARKOD") = txtBarkod.Text.Trim
                dr("MIKTAR") = dblMiktar
                ' dr is the detached row from NewRow, so adding it here inserts the barcode. The
                ' new row is then selected in the grid.
                dsSayim.Tables(0).Rows.Add(dr)
                Dim intSatirIndex As Integer = dsSayim.Tables(0).Rows.IndexOf(dr)
                grdListe.UnSelect(grdListe.CurrentRowIndex)
                grdListe.Select(intSatirIndex)
                grdListe.CurrentRowIndex = intSatirIndex
            End If
            dblToplamMiktar = dblToplamMiktar + dblMiktar
            ToplamMiktarGoster()
            BarkodTemizle()
        Catch ex As Exception
            MsgBox("Hata:" & ex.Message, MsgBoxStyle.Critical, "HATA")
        End Try

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnYeni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYeni.Click
        SaklandiKontrol()
        Temizle()
    End Sub

    Private Sub btnCikis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCikis.Click, btnCikis2.Click
        Button_Cikis()
    End Sub

    Private Sub Button_Cikis()
        ' The save prompt comes after the exit confirmation, and the form closes whether or not
        ' the save succeeds.
        If MsgBox("Çıkmak istediğinize emin misiniz?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Çıkış") = MsgBoxResult.Yes Then
            SaklandiKontrol()
            Me.Close()
        End If
    End Sub

    Private Sub btnSakla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSakla.Click
        Button_Sakla()
    End Sub

    Private Sub Button_Sakla()
        Dim strFilePath As String = ""
        ' The chosen file name is echoed in a message box before it is written.
        If savefd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.inputPanel1.Enabled = False
            strFilePath = savefd.FileName
            MsgBox(strFilePath)
        End If

        If strFilePath = "" Then
            Return
        ElseIf strFilePath.EndsWith(".txt") Or strFilePath.EndsWith(".TXT") Then
            TextDosyayaYaz(strFilePath)
        Else
            TextDosyayaYaz(strFilePath & ".txt")
        End If
    End Sub

    Private Sub TextDosyayaYaz(ByVal strFilePath As String)
        frmStatusMessage.Show("Lütfen bekleyiniz...")
        Cursor.Current = Cursors.WaitCursor

        Dim intIndex As Integer
        Try
            ' Using closes the file even when a write fails, as on a full disk or a removed card.
            Using sw As StreamWriter = File.CreateText(strFilePath)
                ' Writes one "barcode;quantity" line per row, the same format Button_Ac reads.
                ' Quantity uses Double.ToString, so the decimal mark follows the device culture.
                For intIndex = 0 To (dsSayim.Tables(0).Rows.Count - 1)
                    Dim drAdd As DataRow = dsSayim.Tables(0).Rows(intIndex)
                    sw.WriteLine(drAdd("BARKOD") & ";" & drAdd("MIKTAR").ToString)
                Next intIndex
            End Using
            ' Reached only after every line has been written, so a failed write leaves the list
            ' marked as unsaved.
            blnSaklandi = True
        Catch ex As Exception
            frmStatusMessage.Hide()
            Cursor.Current = Cursors.Default
            MsgBox("Hata:" & ex.Message, MsgBoxStyle.Critical, "UYARI")
        End Try
        Cursor.Current = Cursors.Default
        frmStatusMessage.Hide()
    End Sub

    Private Sub txtMiktar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMiktar.GotFocus
        txtMiktar.Select(0, txtMiktar.TextLength)
        Me.inputPanel1.Enabled = True
    End Sub

    Private Sub txtMiktar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMiktar.KeyPress
        ' RestrictTxtDecimal decides which keys the quantity box accepts.
        e.Handled = RestrictTxtDecimal(Asc(e.KeyChar))
    End Sub

    Private Sub txtMiktar_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMiktar.KeyUp
        Select Case e.KeyCode
            ' Enter, F1 and F2 act like the Add, Subtract and Delete buttons. F1 and F2 run only
            ' while those buttons are enabled, so the keys follow the same rules as the buttons.
            Case Is = System.Windows.Forms.Keys.Enter
                Button_Ekle()

            Case Is = System.Windows.Forms.Keys.Escape
                inputPanel1.Enabled = Not (inputPanel1.Enabled)

            Case Is = System.Windows.Forms.Keys.F1
                If btnCikar.Enabled = True Then
                    Button_Cikar()
                End If

            Case Is = System.Windows.Forms.Keys.F2
                If btnSil.Enabled = True Then
                    Button_Sil()
                End If

        End Select
    End Sub

    Private Sub txtMiktar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMiktar.LostFocus
        inputPanel1.Enabled = False
    End Sub

    ''' <summary>
    ''' Normalises the typed quantity. Empty text or a lone "," becomes 1, a two-character value
    ''' like "05" loses its leading zero, and a second comma, as in "1,2,", drops the last
    ''' character. Setting Text raises this event again, but each rule leaves text the rule no
    ''' longer matches. btnEkle is enabled only for a value that parses and is above zero.
    ''' </summary>
    Private Sub txtMiktar_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMiktar.TextChanged
        With txtMiktar
            If .TextLength = 0 Or .Text = "," Then
                .Text = 1
                .Select(0, 1)
            End If

            If .Text.IndexOf(",") < 0 And .TextLength = 2 And .Text.StartsWith("0") Then
                .Text = .Text.Substring(1)
                .Select(1, 0)
            End If

            If .Text.IndexOf(",") <> .Text.LastIndexOf(",") Then
                .Text = .Text.Substring(0, Len(.Text) - 1)
                .Select(.TextLength, 0)
            End If

            Dim dblMiktar As Double = 0
            btnEkle.Enabled = False
            Try
                dblMiktar = Convert.ToDouble(.Text)
                If dblMiktar > 0 Then btnEkle.Enabled = True
            Catch ex As Exception

            End Try

        End With
    End Sub

    Private Sub txtBarkod_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarkod.KeyUp
        Select Case e.KeyCode
            Case Is = System.Windows.Forms.Keys.Enter
                ' An empty barcode or "0" is treated as no scan and resets the input.
                If txtBarkod.Text.Trim = "" Or txtBarkod.Text.Trim = "0" Then
                    BarkodTemizle()
                    Exit Sub
                End If
                ListedeVarYok()
                ' In automatic mode the quantity is still the 1 set by BarkodTemizle, so each scan
                ' adds one unit.
                If blnMiktarOtomatik Then Button_Ekle()

            Case Is = System.Windows.Forms.Keys.Escape
                inputPanel1.Enabled = Not (inputPanel1.Enabled)
        End Select
    End Sub

    Private Sub ToplamMiktarGoster()
        ' Shows the row count and total, for example "Satır:3 - Miktar:7,5".
        lblToplamMiktar.Text = String.Format("Satır:{0} - Miktar:{1} ", dsSayim.Tables(0).Rows.Count, dblToplamMiktar)
        If dsSayim.Tables(0).Rows.Count > 0 Then btnSakla.Enabled = True
    End Sub

    Private Sub grdListe_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdListe.CurrentCellChanged
        ' Highlights the whole row of the clicked cell.
        Me.grdListe.Select(Me.grdListe.CurrentCell.RowNumber)
    End Sub

    Private Sub SaklandiKontrol()
        ' Asks only when there are unsaved changes and at least one row. An empty list never
        ' triggers the prompt.
        If blnSaklandi = False And dsSayim.Tables(0).Rows.Count > 0 Then
            If MsgBox("Henüz kaydedilmemiş. Kaydedilsin mi?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = MsgBoxResult.Yes Then
                Button_Sakla()
            End If
        End If
    End Sub


    Private Sub chkMiktar_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkMiktar.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then chkMiktar.Checked = Not (chkMiktar.Checked)
    End Sub

    ''' <summary>
    ''' Switching modes hides the quantity panel and the document-type combo, then resets the scan
    ''' input so the new mode takes effect at once.
    ''' </summary>
    Private Sub chkMiktar_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMiktar.CheckStateChanged
        blnMiktarOtomatik = chkMiktar.Checked
        pnlMiktar.Visible = Not (blnMiktarOtomatik)
        cmbDurum.Visible = Not (blnMiktarOtomatik)
        BarkodTemizle()
    End Sub

    Private Function DeviceName() As String
        Return System.Net.Dns.GetHostName()
    End Function

    ''' <summary>
    ''' Reads the whole file into an array sized from the stream length. On a read error it shows
    ''' the message and returns Nothing.
    ''' </summary>
    Private Function ReadFile(ByVal FilePath As String) As Byte()
        Using stream As FileStream = _
            New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            Dim returnByteArray() As Byte
            Try
                Dim fileLength As Long = stream.Length
                ReDim returnByteArray(fileLength - 1)
                stream.Read(returnByteArray, 0, fileLength)
            Catch ex As Exception
                MsgBox(ex.Message)
                Return Nothing
            End Try
            Return returnByteArray
        End Using
    End Function


    ''' <summary>
    ''' Removes the current row after confirmation. The barcode and quantity are copied before
    ''' Delete, because a deleted row's values can no longer be read. Rows added in this form are
    ''' never accepted, so Delete takes them out of Rows, and the count shown drops with it.
    ''' </summary>
    Private Sub Button_Sil()
        Dim strBarkod As String = dr("BARKOD")
        Dim dblMiktar As Double = dr("MIKTAR")
        If MsgBox(strBarkod & " silinsin mi?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Barkod Sil") = MsgBoxResult.Yes Then
            blnSaklandi = False
            Cursor.Current = Cursors.WaitCursor
            Try
                dr.Delete()
                dblToplamMiktar = dblToplamMiktar - dblMiktar
                ToplamMiktarGoster()
                BarkodTemizle()
                If dsSayim.Tables(0).Rows.Count > 0 Then
                    grdListe.UnSelect(grdListe.CurrentRowIndex)
                End If
            Catch ex As Exception
                Cursor.Current = Cursors.Default
                MsgBox("Hata : " & ex.Message)
            End Try
            Cursor.Current = Cursors.Default
        End If
        txtBarkod.Focus()
    End Sub

    Private Sub Button_Cikar()
        If MiktarKontrol() = False Then Return

        Dim dblMiktar As Double = Convert.ToDouble(txtMiktar.Text.Trim)

        Try
            ' Subtraction must leave a positive remainder. For a row at 5, entering 5 is refused,
            ' while entering 2 leaves 3 and lowers the total by 2.
            If dr("MIKTAR") <= dblMiktar Then
                MsgBox("Çıkartılacak miktar mevcut miktardan küçük olmalıdır.", MsgBoxStyle.Information, "UYARI")
                txtMiktar.Focus()
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor
            blnSaklandi = False
            If blnListedeVar = True Then
                dr("MIKTAR") -= dblMiktar
                dblToplamMiktar = dblToplamMiktar - dblMiktar
                ToplamMiktarGoster()
                BarkodTemizle()
            End If
        Catch ex As Exception
            MsgBox("Hata:" & ex.Message, MsgBoxStyle.Critical, "HATA")
        End Try

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Looks up the trimmed barcode, matching how Button_Ekle stores it. A hit selects the existing
    ''' row and enables Add, Subtract and Delete. A miss prepares a detached NewRow with only Add
    ''' enabled. In manual mode the quantity is then reset to 1 and focused for entry.
    ''' </summary>
    Private Sub ListedeVarYok()
        If blnMiktarOtomatik = False Then
            pnlIslemler.Enabled = True
        End If
        Dim key() As Object = {txtBarkod.Text.Trim}
        blnListedeVar = dsSayim.Tables(0).Rows.Contains(key)

        If blnListedeVar Then
            dr = dsSayim.Tables(0).Rows.Find(key)
            lblOncekiMiktar.Text = String.Format("Miktar={0}", FormatNumber(dr("MIKTAR"), NumDigitsAfterDecimal:=2, IncludeLeadingDigit:=TriState.UseDefault, UseParensForNegativeNumbers:=TriState.UseDefault))

            Dim intSatirIndex As Integer = dsSayim.Tables(0).Rows.IndexOf(dr)
            grdListe.UnSelect(grdListe.CurrentRowIndex)
            grdListe.Select(intSatirIndex)
            grdListe.CurrentRowIndex = intSatirIndex
            If blnMiktarOtomatik = False Then
                btnEkle.Enabled = True
                btnSil.Enabled = True
                btnCikar.Enabled = True
            End If
        Else
            dr = dsSayim.Tables(0).NewRow
            lblOncekiMiktar.Text = String.Format("Miktar={0}", FormatNumber(0, NumDigitsAfterDecimal:=2, IncludeLeadingDigit:=TriState.UseDefault, UseParensForNegativeNumbers:=TriState.UseDefault))
            If blnMiktarOtomatik = False Then
                btnEkle.Enabled = True
                btnSil.Enabled = False
                btnCikar.Enabled = False
            End If
        End If

        If blnMiktarOtomatik = False Then
            txtMiktar.Text = "1"
            pnlMiktar.Enabled = True
            txtMiktar.Focus()
        End If

    End Sub

    Private Sub btnCikar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCikar.Click
        Button_Cikar()
    End Sub

    Private Sub btnSil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSil.Click
        Button_Sil()
    End Sub

    Private Sub btnGonder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGonder.Click
        Button_Gonder()
    End Sub

    Private Sub Button_Gonder()
        Try
            ' A document type must be chosen, because its text becomes the start of the mail
            ' subject.
            If cmbDurum.SelectedIndex = -1 Then
                MsgBox("Belge türü seçiniz!", MsgBoxStyle.Exclamation, "Uyarı")
                Exit Sub
            End If

            Dim strFilePath As String = ""
            If openfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                strFilePath = openfd.FileName
            End If

            If strFilePath = "" Then Exit Sub

            Try
                Cursor.Current = Cursors.WaitCursor
                frmStatusMessage.Show("Dosya yükleniyor." & vbCrLf & "Lütfen bekleyiniz...")

                Dim bytContent As Byte() = ReadFile(strFilePath)
                ' Uploads the file bytes under the local path. A reply starting with "Hata" means
                ' failure. Any other reply is used as the attachment path for the mail.
                Dim strReturn As String = FenbedorWebService.UploadFile("", strFilePath, bytContent)

                Cursor.Current = Cursors.Default
                frmStatusMessage.Hide()

                If strReturn.StartsWith("Hata") = False Then
                    Dim strAttachmentsFilePath() As String = {strReturn}
                    ' The subject is built from the document type and the note, for example "Sayım
                    ' - depo 1". pstrMail supplies the recipient.
                    If FenbedorWebService.MailGonder_2("info@shop.example", pstrMail, cmbDurum.Text & " - " & txtAciklama.Text, "...", strAttachmentsFilePath) = True Then
                        MsgBox("Mail gönderildi!", MsgBoxStyle.Information, "Mail")
                    Else
                        MsgBox("Mail gönderilemedi!", MsgBoxStyle.Exclamation, "Uyarı")
                    End If
                Else
                    MsgBox(strFilePath & " yüklenemedi." & strReturn, MsgBoxStyle.Critical, "Uyarı")
                End If

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                frmStatusMessage.Hide()
                MsgBox("Hata:" & ex.Message, MsgBoxStyle.Critical, "Uyarı")
            End Try

        Catch ex As Exception
            frmStatusMessage.Hide()
            Cursor.Current = Cursors.Default
            MsgBox("Mail gönderilemedi!", MsgBoxStyle.Exclamation, "UYARI")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the file as an HTTP POST body in 2048-byte blocks. It then starts reading the response
    ''' asynchronously, with DataUploadCompleted as the callback and the request passed as its
    ''' state.
    ''' </summary>
    Private Sub HttpUpload(ByVal strFilePath As String, ByVal fileInf As System.IO.FileInfo)
        Try
            Dim httpReq As HttpWebRequest = WebRequest.Create("http://203.0.113.8/WS")

            httpReq.Method = "POST"
            MsgBox("POST")

            Dim httpAr As IAsyncResult
            Using fs As FileStream = fileInf.OpenRead()
                MsgBox("fileInf.OpenRead")

                Using sr As Stream = httpReq.GetRequestStream()
                    MsgBox("httpReq.GetRequestStream")

                    Dim buffer(2047) As Byte
                    Dim read As Integer = fs.Read(buffer, 0, buffer.Length)

                    Do Until read = 0
                        sr.Write(buffer, 0, read)
                        MsgBox("sr.Write(buffer, 0, read)")
                        Application.DoEvents()
                        read = fs.Read(buffer, 0, buffer.Length)
                        MsgBox("fs.Read(buffer, 0, buffer.Length)")
                    Loop

                    sr.Flush()
                End Using

                fs.Flush()
            End Using

            httpAr = httpReq.BeginGetResponse(AddressOf DataUploadCompleted, httpReq)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub DataUploadCompleted(ByVal ar As IAsyncResult)
        ':Response objesi alınır.
        Dim httpReq As HttpWebRequest = ar.AsyncState
        Dim httpRes As HttpWebResponse = httpReq.EndGetResponse(ar)


    End Sub

    Private Sub cmbDurum_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub pnlIslemler_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlIslemler.GotFocus

    End Sub

    Private Sub pnlBarkod_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBarkod.GotFocus

    End Sub


End Class
