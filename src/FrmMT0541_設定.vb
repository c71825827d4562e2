'=========================================================
'  FORM_NAME = FrmMT0541_設定 (Shift+F5 設定)
'  画面定義ファイルに保存するプリンター (Xmlプリンター) を設定する。
'  OK: mFrmMT0541 の mXml画面定義・gstrPrinterNm・ヘッダーに反映し、画面定義ファイルを書き出す。
'=========================================================
Public Class FrmMT0541_設定
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The list holds the installed printers, but the box also accepts free typing. btnOK_Click
    ''' reads only the text.
    ''' </summary>
    Public cmbプリンター As New ComboBox
    Public WithEvents btnOK As New Button
    Public btnCancel As New Button

    Public Sub New()
        Dim lbl As New Label

        Me.Text = gstrPGMID & " 設定"
        Me.ClientSize = New Size(420, 110)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False

        lbl.Text = "プリンター:"
        lbl.SetBounds(12, 20, 80, 20)
        cmbプリンター.SetBounds(96, 16, 310, 20)
        btnOK.Text = "OK"
        btnOK.SetBounds(230, 64, 84, 28)
        ' Because DialogResult is set, the form closes with OK once btnOK_Click has run, so no
        ' explicit Close is needed.
        btnOK.DialogResult = DialogResult.OK
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(322, 64, 84, 28)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lbl, cmbプリンター, btnOK, btnCancel})

        'インストール済みプリンターから選ぶか、名前を入力する
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' The box starts from the current global name. That name may be empty or missing from the
        ' installed list, and the combo then shows it as plain text.
        cmbプリンター.Text = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sw As System.IO.StreamWriter

        ' The trimmed value goes to three places: the global name, the screen definition
        ' (mXml画面定義) and header slot 11.
        gstrPrinterNm = cmbプリンター.Text.Trim
        mFrmMT0541.mXml画面定義.Xmlプリンター = gstrPrinterNm
        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(11) = gstrPrinterNm
            .CntHP.mcntHP_Disp()

            '画面定義ファイルへ保存 (次回起動時に読まれる)
            sw = New System.IO.StreamWriter(gstrAPL_PATH & .mstr画面定義_File, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
        End With
        ' The file is opened with append False, so it is overwritten. The whole mXml画面定義 structure
        ' is serialized, so every other field is written back as it is now in memory, not only the
        ' printer.
        With New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT0541.XmlData))
            .Serialize(sw, mFrmMT0541.mXml画面定義)
        End With
        ' Close flushes the Shift_JIS text to disk. The file is read again at the next start.
        sw.Close()
    End Sub

End Class
