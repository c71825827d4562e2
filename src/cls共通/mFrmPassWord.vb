Namespace cls共通

    ''' <summary>
    ''' 担当者コードとパスワードの入力画面。OK で mlngTANTO と mstrPASS に入力値が入る。
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form

        ''' <summary>
        ''' mlngTANTO and mstrPASS are set only when OK is pressed. After Cancel they keep their
        ''' earlier values, which are 0 and "" on a new form.
        ''' </summary>
        Public mlngTANTO As Long
        Public mstrPASS As String = ""
        Public txtTANTO As New TextBox
        Public txtPASS As New TextBox
        Public btnOK As New Button
        Public btnCancel As New Button

        Public Sub New()
            Me.Text = "担当者変更"
            Me.Font = New Font("IPAGothic", 10.5)
            Me.ClientSize = New Size(320, 130)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Controls.Add(New Label With {.Text = "担当者コード", .Location = New Point(16, 18), .AutoSize = True})
            Me.Controls.Add(New Label With {.Text = "パスワード", .Location = New Point(16, 52), .AutoSize = True})
            With txtTANTO
                .Location = New Point(140, 14)
                .Width = 80
            End With
            With txtPASS
                .Location = New Point(140, 48)
                .Width = 160
                .PasswordChar = "*"c
            End With
            With btnOK
                .Text = "OK"
                .Location = New Point(120, 90)
            End With
            With btnCancel
                .Text = "キャンセル"
                .Location = New Point(210, 90)
                .Width = 90
                ' This DialogResult closes the modal dialog with Cancel without needing a handler;
                ' CancelButton below makes Esc do the same.
                .DialogResult = DialogResult.Cancel
            End With
            Me.Controls.AddRange(New Control() {txtTANTO, txtPASS, btnOK, btnCancel})
            ' Enter clicks btnOK. btnOK has no DialogResult of its own, so btnOK_Click must set it
            ' to close the form.
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            AddHandler btnOK.Click, AddressOf btnOK_Click
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Val reads only the leading number: "123abc" gives 123, and "" or "abc" gives 0. The
            ' Double result is converted to Long, so "12.7" gives 13.
            mlngTANTO = Val(txtTANTO.Text)
            mstrPASS = txtPASS.Text
            ' Setting DialogResult on a modal form closes it, after both fields have been filled.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
