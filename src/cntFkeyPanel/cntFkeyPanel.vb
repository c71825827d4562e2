Namespace cntFkeyPanel

    ''' <summary>
    ''' 画面下部のファンクションキーパネル: メッセージ行、進捗バー、F1～F12 と Shift 付き (13～24) のキー
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits Panel

        ''' <summary>
        ''' Arrays span 0 to 24, but the keys use 1 to 24. Index 0 is only reset by mcntFP_Init and
        ''' is never displayed or clicked.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean       '使用可
        Public mcntFPstrL_NAME(24) As String        'キー名 (上段)
        Public mcntFPstrB_NAME(24) As String        '機能名 (下段)
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        Public mcntFPintPbar(1) As Integer          '(0) 最大値 (1) 現在値

        ''' <summary>使用可のキーがクリックされた (キー番号 1～24)</summary>
        Public Event FkeyClick(ByVal intKey As Integer)

        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar
        ''' <summary>
        ''' Labels are created for 1 to 24 only, so mlblKey(0) stays Nothing.
        ''' </summary>
        Private mlblKey(24) As Label

        Public Sub New()
            Dim i As Integer
            ' 130 fits the message row at y 4 to 30 and two key rows at y 36 and 84, each 44 tall,
            ' which ends at 128.
            Me.Height = 130
            With mlblMsg
                .Location = New Point(6, 4)
                .Size = New Size(700, 26)
                .BorderStyle = BorderStyle.Fixed3D
                .BackColor = Color.White
                .TextAlign = ContentAlignment.MiddleLeft
            End With
            With mpbrBar
                .Location = New Point(716, 4)
                .Size = New Size(270, 26)
            End With
            Me.Controls.AddRange(New Control() {mlblMsg, mpbrBar})
            'キーは 4 つずつの組で 2 段 (下段は Shift 付き)
            For i = 1 To 24
                mlblKey(i) = New Label
                With mlblKey(i)
                    ' The key number stored here is what lblKey_Click raises.
                    .Tag = i
                    .Size = New Size(76, 44)
                    ' Each group of 4 keys gets 12 extra pixels. i=1 lands at (6, 36), i=5 at
                    ' 6+320+12=338, and i=12 at 6+880+24=910, ending at 986 like the progress bar;
                    ' i=13 wraps to (6, 84).
                    .Location = New Point(6 + ((i - 1) Mod 12) * 80 + (((i - 1) Mod 12) \ 4) * 12, 36 + ((i - 1) \ 12) * 48)
                    .TextAlign = ContentAlignment.MiddleCenter
                    .BorderStyle = BorderStyle.FixedSingle
                End With
                AddHandler mlblKey(i).Click, AddressOf lblKey_Click
                Me.Controls.Add(mlblKey(i))
            Next
            ' This only fills the arrays; the labels stay blank until cntsubFP_Disp(1) is called.
            mcntFP_Init()
        End Sub

        ''' <summary>キーをすべて名称なし・使用不可に戻す</summary>
        Public Sub mcntFP_Init()
            ' mcntFPintPbar is not reset, and nothing is redrawn until cntsubFP_Disp is called.
            Dim i As Integer
            For i = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>1: キー、5: メッセージ、6: 進捗バーを表示し直す</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim i As Integer
            ' Any other mode value does nothing.
            Select Case intMode
                Case 1
                    For i = 1 To 24
                        With mlblKey(i)
                            .Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                            ' A disabled label raises no Click, so FkeyClick fires only for
                            ' enabled keys, and those keep their own back color.
                            .Enabled = mcntFPintF_FUNC(i)
                            '使用不可はグレー
                            .BackColor = IIf(.Enabled, mcntFPcolBColor(i), SystemColors.Control)
                            .ForeColor = mcntFPcolFColor(i)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' Negative values are clamped to 0, and Value is clamped to the Maximum just
                    ' set, so the ProgressBar never gets an out-of-range value. For example, a
                    ' maximum of 100 with a current value of 150 shows 100.
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
            End Select
        End Sub

        Private Sub lblKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Tag is read late-bound from sender, which is always one of the key labels.
            RaiseEvent FkeyClick(CInt(sender.Tag))
        End Sub

    End Class

End Namespace
