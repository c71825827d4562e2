Namespace Frmプリント範囲

    ''' <summary>
    ''' 範囲指定画面。New では部品と配列だけを作り、画面の配置は Load で項目定義 (gudt項目Data 等) から行う。
    ''' 項目 n の From の番号は 2n-1、To は 2n (F/T 定数)。
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits Form

        Public Structure Command項目
            Public mstrCommand As String
        End Structure

        ''' <summary>
        ''' One group box definition serves both check groups (g 1–2) and radio groups (g 3–5). Load
        ''' reads the numbered fields 1–8 by name with CallByName, and chk_CheckedChanged writes
        ''' _Chk by reflection, so the field names must keep this numbered pattern.
        ''' </summary>
        Public Structure チェックボックス項目
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
            Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
            Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
            Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
            Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
            Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
        End Structure

        ''' <summary>
        ''' This defines one range item n (1–23). mintFlag 1 shows the item and mintToTxtFlag 1 adds
        ''' the To box. mintIndex sets the tab order, and mintNoteFlag 2 removes '/' before parsing.
        ''' mintNnsMaxByte sets the box width and byte limit. The Init values are both the defaults
        ''' and the allowed minimum and maximum.
        ''' </summary>
        Public Structure 項目
            Public mstrName As String
            Public mintFlag, mintKey, mintPosX, mintPosY, mintIndex, mintTabStop, mintHome, mintOrder, mintNoteFlag As Integer
            Public mstrNoteContents As String
            Public mintToTxtFlag As Integer
            Public mstrInitFrom, mstrInitTo As String       '品番 (項目 16) のみ
            Public mlngInitFrom, mlngInitTo As Long
            Public mintNnsMaxByte, mintCopyFlag As Integer
            Public mstrMemo1, mstrMemo2 As String
        End Structure

        ''' <summary>
        ''' Text events carry the F/T number (1–46), Out carries the key number (1–24), and check or
        ''' radio events carry the button number k (1–8).
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public mcnnMate As OracleClient.OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public mstr画面定義_File As String

        ''' <summary>
        ''' In every definition array, index 0 is unused: items run 1–23, check groups 1–2 and radio
        ''' groups 1–3.
        ''' </summary>
        Public gudtCommandData(5) As Command項目
        Public gudtチェックボックス項目Data(2) As チェックボックス項目
        Public gudtラジオボックス項目Data(3) As チェックボックス項目
        Public gudt項目Data(23) As 項目

        Public CntHP As New cntHeadPanel
        Public WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
        ''' <summary>
        ''' Fkey(1–24) enables keys, and index 0 is unused. subFkey_Go ignores any key whose flag is
        ''' False, and subFkey_Function copies the flags to CntFP.
        ''' </summary>
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean        'True: ファンクションキーからの Leave (入力チェックしない)
        Public mblnERR_On As Boolean            '入力エラーあり
        ''' <summary>
        ''' This is set from the initial settings in Load and replaced only by a successful
        ''' psb担当者変更.
        ''' </summary>
        Public glngIni担当者 As Long

        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択
        Public gFrm仕入選択 As New mFrm仕入選択
        Public gFrmメーカー選択 As New mFrmメーカー選択
        Public gFrm季節選択 As New mFrm季節選択

        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分From, txt大分To As New NnsTextBox.NnsTextBox
        Public txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As New NnsTextBox.NnsTextBox
        Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番to As New NnsTextBox.NnsTextBox
        Public txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox
        Public txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As New NnsTextBox.NnsTextBox
        Public rbn1_1 As New RadioButton

        ''' <summary>
        ''' Index is the F/T number: item n's From box is 2n-1 and its To box is 2n. Element 0 is
        ''' Nothing.
        ''' </summary>
        Private mtxtFT() As NnsTextBox.NnsTextBox       'F/T 定数順 (1～46)
        ''' <summary>
        ''' Indexed by F/T number. An entry stays Nothing for any box without a name lookup, and
        ''' psb名称表示 returns early for those boxes.
        ''' </summary>
        Private mlbl名称(46) As Label                   'コード名称 (店舗・分類・部門・仕入先・メーカー)
        ''' <summary>
        ''' Indexed by item n. Only items 1, 5, 6, 7 and 8 name a master table. Empty entries, and
        ''' every n from 9 up, get no name label.
        ''' </summary>
        Private mstr名称Table() As String = {"", "TENPO", "", "", "", "BUNRI", "BUMON", "SIIRE", "MAKER"}

        Public Sub New()
            Me.ClientSize = New Size(1008, 716)
            Me.Font = New Font("IPAGothic", 11)
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            ' KeyPreview lets the form's KeyDown see F1–F12 before the focused text box does.
            Me.KeyPreview = True
            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Me.Controls.AddRange(New Control() {CntHP, CntFP})
            ' The leading Nothing makes the array index equal the F/T number. For example,
            ' txt部門From is 11 and txt部門To is 12, both item 6.
            mtxtFT = New NnsTextBox.NnsTextBox() {Nothing, _
                txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分From, txt大分To, _
                txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, _
                txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo, _
                txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番to, _
                txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To, _
                txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To}
            For intFT As Integer = 1 To 46
                ' Tag holds the F/T number. Each shared handler gets the item back as (Tag + 1) \
                ' 2.
                mtxtFT(intFT).Tag = intFT
                AddHandler mtxtFT(intFT).Enter, AddressOf txt_Enter
                AddHandler mtxtFT(intFT).Validating, AddressOf txt_Validating
                AddHandler mtxtFT(intFT).KeyDown, AddressOf txt_KeyDown
                AddHandler mtxtFT(intFT).TextChanged, AddressOf txt_TextChanged
            Next
        End Sub

        ''' <summary>項目定義から画面を作る</summary>
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Dim n, g, k As Integer

            ' Val returns 0 for an empty or non-numeric setting.
            glngIni担当者 = Val(gobjCommDB.Xml初期設定.Xml担当者)

            For n = 1 To 23
                Dim udt As 項目 = gudt項目Data(n)
                ' Initial values are set before placement. The TextChanged this raises finds no
                ' name label yet, so psbBox配置 fills in the name later.
                psb初期値(n)
                ' Every box is added to the form but hidden. Only items with mintFlag 1 become
                ' visible through psbBox配置, and the To box only when mintToTxtFlag is also 1.
                mtxtFT(n * 2 - 1).Visible = False
                mtxtFT(n * 2).Visible = False
                Me.Controls.AddRange(New Control() {mtxtFT(n * 2 - 1), mtxtFT(n * 2)})
                ' Using 2*mintIndex for From and 2*mintIndex+1 for To keeps each pair adjacent in
                ' the tab order. For example, mintIndex 3 gives 6 and 7.
                mtxtFT(n * 2 - 1).TabIndex = udt.mintIndex * 2
                mtxtFT(n * 2).TabIndex = udt.mintIndex * 2 + 1
                If udt.mintFlag = 1 Then
                    ' The caption is right-aligned in a 195 px label that ends 5 px left of the
                    ' From box. The '～' sits 360 px right of the From box, and the To box 390 px
                    ' right.
                    Me.Controls.Add(New Label With {.Text = Trim(udt.mstrName), .TextAlign = ContentAlignment.MiddleRight, _
                                                    .Location = New Point(udt.mintPosX - 200, udt.mintPosY), .Size = New Size(195, 26)})
                    psbBox配置(n * 2 - 1, udt.mintPosX, udt.mintPosY)
                    If udt.mintToTxtFlag = 1 Then
                        Me.Controls.Add(New Label With {.Text = "～", .Location = New Point(udt.mintPosX + 360, udt.mintPosY + 3), .AutoSize = True})
                        psbBox配置(n * 2, udt.mintPosX + 390, udt.mintPosY)
                    End If
                End If
            Next

            'チェック 1～2 (chk1_k, chk2_k)、ラジオ 1～3 (rbn1_k～rbn3_k)
            For g = 1 To 5
                ' pfc定義 chooses the array, and the index is g for checks and g-2 for radios: g 1
                ' and 2 map to check 1 and 2, g 3–5 map to radio 1–3. The structure is copied into
                ' an Object, so the reads that follow are late bound.
                Dim udt As Object = pfc定義(g)(g - If(g <= 2, 0, 2))
                If udt.mintFlag = 1 Then
                    ' TabIndex 1000+g places the groups after the text boxes in tab order, as long
                    ' as 2*mintIndex+1 stays below 1001.
                    Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm, .TabIndex = 1000 + g, _
                        .Location = New Point(udt.mintLocationX, udt.mintLocationY), .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight)}
                    For k = 1 To 8
                        ' Field names are built as strings; for example, k 3 reads mblnchkNm3Flag.
                        ' A renamed field fails only at run time.
                        If CallByName(udt, "mblnchkNm" & k & "Flag", CallType.Get) Then
                            Dim btn As ButtonBase
                            If g <= 2 Then
                                ' Checked is set before the handler is attached, so the initial
                                ' state raises no change event.
                                Dim chk As New CheckBox With {.Checked = CallByName(udt, "mblnchkNm" & k & "_Chk", CallType.Get)}
                                AddHandler chk.CheckedChanged, AddressOf chk_CheckedChanged
                                btn = chk
                            Else
                                ' Button 1 of radio group 1 reuses the public rbn1_1 field so that
                                ' other code can read it; every other radio button is new. Here
                                ' too, Checked is set before AddHandler.
                                Dim rbn As RadioButton = If(g = 3 And k = 1, rbn1_1, New RadioButton)
                                rbn.Checked = CallByName(udt, "mblnchkNm" & k & "_Chk", CallType.Get)
                                AddHandler rbn.CheckedChanged, AddressOf chk_CheckedChanged
                                btn = rbn
                            End If
                            With btn
                                ' For example, g 4 and k 2 give the name rbn2_2 and Tag 42.
                                ' chk_CheckedChanged splits the Tag back into g 4 and k 2, which
                                ' works because k never exceeds 8.
                                .Name = If(g <= 2, "chk" & g, "rbn" & g - 2) & "_" & k
                                .Tag = g * 10 + k
                                .Text = CallByName(udt, "mstrchkNm" & k, CallType.Get)
                                .Location = New Point(CallByName(udt, "mintchkNm" & k & "_X", CallType.Get), CallByName(udt, "mintchkNm" & k & "_Y", CallType.Get))
                                .AutoSize = True
                            End With
                            gbx.Controls.Add(btn)
                        End If
                    Next
                    Me.Controls.Add(gbx)
                End If
            Next
        End Sub

        ''' <summary>テキストボックス (と名称ラベル) を置く</summary>
        Private Sub psbBox配置(ByVal intFT As Integer, ByVal intX As Integer, ByVal intY As Integer)
            ' The item is derived from the F/T number; for example, both 11 and 12 give (12) \ 2 =
            ' 6 and (13) \ 2 = 6.
            Dim n As Integer = (intFT + 1) \ 2
            ' Width is 10 px per byte plus 14, so 5 bytes gives 64 px. The same byte count also
            ' limits typing in the NnsTextBox.
            Dim intW As Integer = gudt項目Data(n).mintNnsMaxByte * 10 + 14
            With mtxtFT(intFT)
                .mintMaxByte = gudt項目Data(n).mintNnsMaxByte
                .Location = New Point(intX, intY)
                .Width = intW
                .Visible = True
            End With
            ' A name label is made only for items that have a master table. It is created per F/T
            ' number, so the From and To boxes each get their own label, 6 px right of the box.
            If n < mstr名称Table.Length AndAlso mstr名称Table(n) <> "" Then
                mlbl名称(intFT) = New Label With {.Location = New Point(intX + intW + 6, intY + 3), .Size = New Size(170, 22)}
                Me.Controls.Add(mlbl名称(intFT))
                ' The name is shown at once because psb初期値 ran before this label existed.
                psb名称表示(intFT)
            End If
        End Sub

        ''' <summary>チェック (g 1～2) かラジオ (g 3～5) の定義配列</summary>
        Private Function pfc定義(ByVal g As Integer) As チェックボックス項目()
            Return If(g <= 2, gudtチェックボックス項目Data, gudtラジオボックス項目Data)
        End Function

        Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' sender is late bound. For example, Tag 42 gives g 4 and k 2.
            Dim g As Integer = sender.Tag \ 10
            Dim k As Integer = sender.Tag Mod 10
            Dim udt() As チェックボックス項目 = pfc定義(g)
            Dim intI As Integer = g - If(g <= 2, 0, 2)
            Dim obj As ValueType = udt(intI)      'Object だと VB が値をコピーして渡すため ValueType

            'チェック状態を定義に残す
            obj.GetType.GetField("mblnchkNm" & k & "_Chk").SetValue(obj, sender.Checked)
            ' Reflection SetValue changes the boxed copy, and this assignment copies it back. udt
            ' is the same array as the field, so the stored definition itself keeps the new check
            ' state.
            udt(intI) = obj
            'ラジオは選ばれた側だけ通知する
            If g > 2 And sender.Checked = False Then Exit Sub
            ' Changing the selection in a radio group raises CheckedChanged on both buttons. Both
            ' record their state above, but only the button becoming checked reaches these events.
            Select Case g
                Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(k)
                Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(k)
                Case 3 : RaiseEvent Frmプリント範囲_Rbn1Chg(k)
                Case 4 : RaiseEvent Frmプリント範囲_Rbn2Chg(k)
                Case 5 : RaiseEvent Frmプリント範囲_Rbn3Chg(k)
            End Select
        End Sub

        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            ' Raised once after the first show, when Load has already placed every control.
            ' ShownGo comes before Disp_New_Go.
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        ''' <summary>項目 n の From/To を初期値に戻す</summary>
        Private Sub psb初期値(ByVal n As Integer)
            With gudt項目Data(n)
                ' Only item 16 uses string initial values. Other items show the Long as text, so
                ' an initial 0 shows as '0'.
                mtxtFT(n * 2 - 1).Text = If(n = 16, .mstrInitFrom, CStr(.mlngInitFrom))
                mtxtFT(n * 2).Text = If(n = 16, .mstrInitTo, CStr(.mlngInitTo))
            End With
        End Sub

        '----- テキストボックス -----
        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            'エラーで戻ったときはエラーの説明を残す
            If mblnERR_On = False Then
                ' The item is (Tag + 1) \ 2. Its mstrMemo1 guidance goes to message slot 5.
                CntFP.mcntFPstrMsg = Trim(gudt項目Data((sender.Tag + 1) \ 2).mstrMemo1)
                CntFP.cntsubFP_Disp(5)
            End If
            RaiseEvent Frmプリント範囲_Got(sender.Tag)
        End Sub

        Private Sub txt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            ' The check is skipped while a function key is running. Otherwise a failed check
            ' cancels the move and keeps focus in the box.
            If mblnChk_Cancel = False Then
                e.Cancel = Not pfc入力Check(sender.Tag)
            End If
            ' Lost is raised even when the check failed.
            RaiseEvent Frmプリント範囲_Lost(sender.Tag)
        End Sub

        Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                ' The Enter key press is suppressed, and focus moves to the next tab stop,
                ' wrapping round. That move runs Validating, which can keep focus here. TxtIn is
                ' raised either way.
                e.SuppressKeyPress = True
                Me.SelectNextControl(sender, True, True, True, True)
                RaiseEvent Frmプリント範囲_TxtIn(sender.Tag)
            End If
        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' TextChanged also fires from psb初期値 and psb中止, so name labels follow resets as well
            ' as typing.
            psb名称表示(sender.Tag)
            RaiseEvent Frmプリント範囲_Txtchg(sender.Tag)
        End Sub

        Private Sub psb名称表示(ByVal intFT As Integer)
            If mlbl名称(intFT) Is Nothing Then Exit Sub
            ' Nothing, meaning empty or non-numeric input, clears the label. Any other code is
            ' looked up in the item's table.
            Dim objCd As Object = pfc入力値(intFT)
            mlbl名称(intFT).Text = If(objCd Is Nothing, "", pfc名称_Get(mstr名称Table((intFT + 1) \ 2), objCd))
        End Sub

        ''' <summary>入力値。品番は文字列、他は数値 (日付は / を除く)。数字でなければ Nothing。</summary>
        Private Function pfc入力値(ByVal intFT As Integer) As Object
            Dim n As Integer = (intFT + 1) \ 2
            Dim strV As String = mtxtFT(intFT).Text

            ' Item 16 returns trimmed text, even when empty, so it never yields Nothing.
            If n = 16 Then Return Trim(strV)
            ' NoteFlag 2 marks a date-style entry; for example, '12/31' becomes '1231' before the
            ' digit test.
            If gudt項目Data(n).mintNoteFlag = 2 Then strV = Replace(strV, "/", "")
            ' The Like pattern matches if any character is not a digit, so '-1', '1.5' and ' 12'
            ' all give Nothing. Only plain digit strings reach CDec.
            If strV = "" OrElse strV Like "*[!0-9]*" Then Return Nothing
            ' For example, '007' becomes 7.
            Return CDec(strV)
        End Function

        ''' <summary>
        ''' 入力チェック: 数字、初期値の範囲内、From が To を超えない。誤りはメッセージ行に出して False。
        ''' </summary>
        Private Function pfc入力Check(ByVal intFT As Integer) As Boolean
            Dim n As Integer = (intFT + 1) \ 2
            Dim objV As Object = pfc入力値(intFT)
            ' Both ends are read, so the From/To order is checked whichever of the two boxes is
            ' being left.
            Dim objF As Object = pfc入力値(n * 2 - 1)
            Dim objT As Object = pfc入力値(n * 2)
            Dim strMsg As String = ""

            With gudt項目Data(n)
                ' IIf evaluates both branches. The limits are strings for item 16 and Long
                ' otherwise, so comparisons below are string comparisons for 品番 and numeric ones
                ' for every other item.
                Dim objMin As Object = IIf(n = 16, Trim(.mstrInitFrom), .mlngInitFrom)
                Dim objMax As Object = IIf(n = 16, Trim(.mstrInitTo), .mlngInitTo)
                ' The rules run in order (not numeric, out of range, From greater than To) and
                ' only the first failure is reported. An empty other end skips the order rule.
                If objV Is Nothing Then
                    strMsg = "は数字で入力してください。"
                ElseIf objV < objMin OrElse objV > objMax Then
                    strMsg = "は " & objMin & "～" & objMax & " の範囲で入力してください。"
                ElseIf objF IsNot Nothing AndAlso objT IsNot Nothing AndAlso objF > objT Then
                    strMsg = "の開始が終了を超えています。"
                End If
                ' The flag is set on every check, so a passing check clears an earlier error and
                ' txt_Enter shows the guidance text again.
                mblnERR_On = (strMsg <> "")
                If mblnERR_On Then
                    ' The message is the item's note text followed by the rule text, for example
                    ' the note then 'は 1～999 の範囲で入力してください。'.
                    CntFP.mcntFPstrMsg = Trim(.mstrNoteContents) & strMsg
                    CntFP.cntsubFP_Disp(5)
                    ' SelectAll lets new typing replace the wrong value.
                    mtxtFT(intFT).SelectAll()
                End If
            End With
            Return Not mblnERR_On
        End Function

        '----- ファンクションキー -----
        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                ' Handled stops the focused control from also processing the key.
                e.Handled = True
                ' F1–F12 become 1–12, and Shift adds 12. Shift+F1 therefore becomes 13, which
                ' subFkey_Go treats as 担当者変更, and Shift+F3 becomes 15.
                subFkey_Go(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            End If
        End Sub

        Private Sub CntFP_FkeyClick(ByVal intKey As Integer) Handles CntFP.FkeyClick
            ' Clicks on CntFP already arrive as key numbers 1–24 and take the same path as the
            ' keyboard.
            subFkey_Go(intKey)
        End Sub

        ''' <summary>
        ''' キー i (1～24) の処理。Fkey(i) が True のときだけ: 3 中止、13 担当者変更、他は Frmプリント範囲_Out。
        ''' </summary>
        Public Sub subFkey_Go(ByVal intKey As Integer)
            ' Both callers pass 1–24. A disabled key does nothing and shows no message.
            If Fkey(intKey) = False Then Exit Sub

            ' While this is True, any Validating raised during the key's work skips pfc入力Check.
            ' That lets focus move freely.
            mblnChk_Cancel = True
            Select Case intKey
                Case 3
                    psb中止()
                Case 13
                    psb担当者変更()
                ' For other keys, the active box is still checked so that handlers of Out can read
                ' mblnERR_On. A failed check does not stop the event.
                Case Else
                    '入力中の項目もチェックしておく (誤りは mblnERR_On)
                    If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then pfc入力Check(Me.ActiveControl.Tag)
                    RaiseEvent Frmプリント範囲_Out(intKey)
            End Select
            mblnChk_Cancel = False
        End Sub

        ''' <summary>CntFP のキーを Fkey に合わせる</summary>
        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            ' Mode 1 follows the key-flag update here, while every message change in this form
            ' uses mode 5.
            CntFP.cntsubFP_Disp(1)
        End Sub

        ''' <summary>F3 中止: 全項目を初期値に戻す</summary>
        Private Sub psb中止()
            ' Resetting the texts fires TextChanged per box, so name labels and Txtchg listeners
            ' update. Then the error state and message are cleared, and Disp_New_Go is raised as
            ' it is at first show.
            For n As Integer = 1 To 23
                psb初期値(n)
            Next
            mblnERR_On = False
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        ''' <summary>Shift+F1 担当者: コードとパスワードを担当者マスタで確かめて切り替える</summary>
        Private Sub psb担当者変更()
            Dim frm As New cls共通.mFrmPassWord

            ' Cancel leaves the 担当者 and the message unchanged.
            If frm.ShowDialog(Me) = DialogResult.OK Then
                ' pfcMaster_Get returns Nothing when there is no TANTO row, so an unknown code
                ' fails the same way as a wrong password.
                Dim strPass As String = pfcMaster_Get("TANTO", "PASS", frm.mlngTANTO)
                If strPass IsNot Nothing AndAlso strPass = frm.mstrPASS Then
                    glngIni担当者 = frm.mlngTANTO
                    ' Header slot 8 shows the code padded to five digits; for example, 42 becomes
                    ' '00042'.
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                    CntFP.mcntFPstrMsg = ""
                Else
                    CntFP.mcntFPstrMsg = "担当者コードかパスワードが違います。"
                End If
                CntFP.cntsubFP_Disp(5)
            End If
            ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
            frm.Dispose()
        End Sub

        '----- 名称取得 (コードが無ければ "") -----
        Public Function fncTenpo_Nm_Get(ByVal intCd As Integer) As String
            ' Each wrapper widens the Integer code to Long. It returns "" when no master row
            ' exists.
            Return pfc名称_Get("TENPO", intCd)
        End Function

        Public Function fncBunri_Nm_Get(ByVal intCd As Integer) As String
            Return pfc名称_Get("BUNRI", intCd)
        End Function

        Public Function fncBumon_Nm_Get(ByVal intCd As Integer) As String
            Return pfc名称_Get("BUMON", intCd)
        End Function

        Public Function fncSiire_Nm_Get(ByVal intCd As Integer) As String
            Return pfc名称_Get("SIIRE", intCd)
        End Function

        Public Function fncmaker_Nm_Get(ByVal intCd As Integer) As String
            Return pfc名称_Get("MAKER", intCd)
        End Function

        Private Function pfc名称_Get(ByVal strTable As String, ByVal lngCd As Long) As String
            ' Concatenating with "" turns Nothing into "", so a missing code gives an empty name.
            Return "" & pfcMaster_Get(strTable, "NM", lngCd)
        End Function

        ''' <summary>マスタ strTable の会社・コード lngCd の行の列 strCol。行が無ければ Nothing。</summary>
        Private Function pfcMaster_Get(ByVal strTable As String, ByVal strCol As String, ByVal lngCd As Long) As String
            ' Table and column are placed in the SQL text, and only the company and code are bound
            ' parameters. The company is Val of Xml会社, so a blank setting gives 0.
            Dim row As DataRow = cls共通.fnc行_get(mcnnMate, "SELECT " & strCol & " FROM " & strTable & " WHERE KAISYA = :KAISYA AND CD = :CD", _
                                                 ":KAISYA", CInt(Val(gobjCommDB.Xml初期設定.Xml会社)), ":CD", lngCd)
            If row Is Nothing Then Return Nothing
            ' "" & turns a database null into "", so an existing row with a null column returns ""
            ' rather than Nothing.
            Return "" & row(strCol)
        End Function

    End Class

End Namespace
