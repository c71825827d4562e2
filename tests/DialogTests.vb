''' <summary>範囲指定画面: 既定定義の配置、入力チェック、F3 中止、担当者変更、使用不可のキー。</summary>
Public Class DialogTests
    Implements IDisposable

    ''' <summary>
    ''' The dialog under test; xUnit builds a new instance of this class per test, so each test gets
    ''' a fresh dialog and connection.
    ''' </summary>
    Private mdlg As mFrmプリント範囲
    ''' <summary>
    ''' Every Frmプリント範囲_Out argument in the order raised; DisabledKeysDoNothing expects exactly 8
    ''' and 17.
    ''' </summary>
    Private mlstOut As New List(Of Integer)
    Private mintNew As Integer

    ''' <summary>既定の画面定義をプログラムと同じ手順で作り、Shown と同じように画面へ渡して表示する。</summary>
    Public Sub New()
        gstrAPL_PATH = NewFolder()
        ' Sized to four elements before the private subXml_画面定義_Read is invoked by reflection to
        ' fill the global definitions.
        ReDim gudtラジオボックス項目Data(3)
        GetType(mFrmMT0541).GetMethod("subXml_画面定義_Read", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New mFrmMT0541, Nothing)
        gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
        mdlg = New mFrmプリント範囲
        With mdlg
            .gudt項目Data = gudt項目Data
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            .mcnnMate = OpenDb()
            .gobjCommDB = New clsCommDB.mclsCommDB
            .gobjCommDB.Xml初期設定.Xml会社 = "1"
            .gobjCommDB.Xml初期設定.Xml担当者 = "00001"
            ' Enables function keys 1, 3, 8, 13 and 17; the key tests treat index 13 as Shift+F1
            ' and 17 as Shift+F5.
            For Each i In {1, 3, 8, 13, 17}
                .Fkey(i) = True
            Next
            AddHandler .Frmプリント範囲_Out, Sub(e) mlstOut.Add(e)
            AddHandler .Frmプリント範囲_Disp_New_Go, Sub() mintNew += 1
            .Show()
        End With
        Application.DoEvents()
        ' Anything raised while the dialog opened is discarded, so mintNew counts only what a test
        ' itself triggers.
        mintNew = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mdlg.mcnnMate.Close()
        mdlg.Close()
        mdlg.Dispose()
    End Sub

    Private Function Box(ByVal strName As String) As TextBox
        Return GetType(mFrmプリント範囲).GetField(strName).GetValue(mdlg)
    End Function

    Private Sub PressKey(ByVal keyData As Keys)
        ' OnKeyDown is protected on Control, so it is invoked by reflection on the form itself;
        ' the key reaches the form whatever control has focus, and DoEvents then runs queued work.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mdlg, {New KeyEventArgs(keyData)})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Layout_DefaultItemsAndToBoxes()
        ' Only public NnsTextBox fields that are Visible count; both lists are sorted so field
        ' order does not matter.
        Dim lstVisible = GetType(mFrmプリント範囲).GetFields.Where(Function(f) f.FieldType Is GetType(NnsTextBox.NnsTextBox) AndAlso Box(f.Name).Visible).Select(Function(f) f.Name)
        Assert.Equal({"txt店舗From", "txt日付From", "txt分類From", "txt分類To", "txt部門From", "txt部門To", "txt仕入先From", "txt仕入先To",
                      "txtメーカーFrom", "txtメーカーTo", "txtレポートFrom", "txtレポートTo"}.OrderBy(Function(x) x), lstVisible.OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub Layout_DefaultRadioGroupAndInitialValues()
        With mdlg
            Assert.True(.rbn1_1.Checked)
            Assert.Equal("実ﾃﾞｰﾀｰ", .rbn1_1.Text)
            Assert.Equal("対象商品", .rbn1_1.Parent.Text.Trim("　"c))
            Assert.Equal(New Drawing.Point(220, 500), .rbn1_1.Parent.Location)
            Assert.Equal("商品ﾏｽﾀｰ", .rbn1_1.Parent.Controls("rbn1_2").Text)
            ' Find with True searches nested containers too, so the default definition creates no
            ' chk1_1 anywhere.
            Assert.Empty(.Controls.Find("chk1_1", True))
            Assert.Equal("9999", .txt部門To.Text)
            Assert.Equal("99999", .txt店舗To.Text)
            Assert.Equal(1, .glngIni担当者)

            'ラジオの変更は定義に残る
            CType(.rbn1_1.Parent.Controls("rbn1_2"), RadioButton).Checked = True
            Assert.True(.gudtラジオボックス項目Data(1).mblnchkNm2_Chk)
            Assert.False(.gudtラジオボックス項目Data(1).mblnchkNm1_Chk)
        End With
    End Sub

    <Theory>
    <InlineData("fncBumon_Nm_Get", 101, "菓子")>
    <InlineData("fncmaker_Nm_Get", 7001, "山田製菓")>
    <InlineData("fncTenpo_Nm_Get", 9, "")>
    Public Sub NameLookups(ByVal strFunc As String, ByVal intCd As Integer, ByVal strExpected As String)
        ' Each lookup is a public function taking the code; a code with no row, such as store 9,
        ' returns an empty string.
        Assert.Equal(strExpected, GetType(mFrmプリント範囲).GetMethod(strFunc).Invoke(mdlg, {intCd}))
    End Sub

    <Fact>
    Public Sub Name_ShownBesideTheCode()
        mdlg.txt部門From.Text = "102"
        Assert.Contains(mdlg.Controls.OfType(Of Label), Function(l) l.Text = "飲料" And l.Left > mdlg.txt部門From.Right)
    End Sub

    ''' <summary>誤りは mblnERR_On とメッセージ行、フォーカスはその項目に残る。正しい入力はエラーを消す。</summary>
    <Theory>
    <InlineData("txt店舗From", "A", "", "", True, "数字")>
    <InlineData("txt店舗From", "100000", "", "", True, "範囲")>
    <InlineData("txt部門To", "5", "txt部門From", "6", True, "開始")>
    <InlineData("txt店舗From", "2", "", "", False, "")>
    <InlineData("txt日付From", "2026/04/01", "", "", False, "")>
    Public Sub EntryCheck(ByVal strBox As String, ByVal strText As String, ByVal strOther As String, ByVal strOtherText As String,
                          ByVal blnErr As Boolean, ByVal strMsg As String)
        ' The other box is filled first, so with 部門 From 6 and then To 5 the To check sees a start
        ' above the end.
        If strOther <> "" Then Box(strOther).Text = strOtherText
        ' The flag starts opposite to the expected result, so the assertion proves the check
        ' changed it.
        mdlg.mblnERR_On = Not blnErr
        Box(strBox).Focus()
        Application.DoEvents()
        Box(strBox).Text = strText
        ' Moving to the next control makes the box leave, which runs its entry check; on an error
        ' focus stays in the box.
        mdlg.SelectNextControl(Box(strBox), True, True, True, True)
        Application.DoEvents()

        Assert.Equal(blnErr, mdlg.mblnERR_On)
        Assert.Equal(blnErr, Box(strBox).Focused)
        If blnErr Then Assert.Contains(strMsg, mdlg.CntFP.mcntFPstrMsg)
    End Sub

    <Fact>
    Public Sub F3_RestoresInitialValues()
        mdlg.txt店舗From.Text = "2"
        mdlg.txt部門To.Text = "500"
        mdlg.mblnERR_On = True

        PressKey(Keys.F3)

        Assert.Equal("0", mdlg.txt店舗From.Text)
        Assert.Equal("9999", mdlg.txt部門To.Text)
        Assert.False(mdlg.mblnERR_On)
        Assert.Equal(1, mintNew)
        Assert.Empty(mlstOut)
    End Sub

    ''' <summary>Shift+F1: 担当者マスタのコードとパスワードが合えば担当者とヘッダーが変わる。</summary>
    <Theory>
    <InlineData("2", "2222", 2, "00002")>
    <InlineData("2", "1111", 1, Nothing)>
    <InlineData("7", "1111", 1, Nothing)>
    Public Sub StaffChange(ByVal strCd As String, ByVal strPass As String, ByVal lngExpected As Long, ByVal strHeader As String)
        ' Shift+F1 opens the password form modally, so a timer whose Tick runs inside that modal
        ' loop fills it in, stopping once the form is found.
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each frm In Application.OpenForms.OfType(Of cls共通.mFrmPassWord).ToList
                                     tmr.Stop()
                                     frm.txtTANTO.Text = strCd
                                     frm.txtPASS.Text = strPass
                                     frm.btnOK.PerformClick()
                                 Next
                             End Sub
        tmr.Start()

        PressKey(Keys.F1 Or Keys.Shift)
        tmr.Dispose()

        Assert.Equal(lngExpected, mdlg.glngIni担当者)
        ' Header slot 8 shows the new code only after a successful change; a wrong password or
        ' unknown code leaves it Nothing and 担当者 at 1.
        Assert.Equal(strHeader, mdlg.CntHP.mcntHP_NAME(8))
        Assert.Empty(mlstOut)
    End Sub

    <Fact>
    Public Sub DisabledKeysDoNothing()
        ' With 3 and 13 off, F3 and Shift+F1 do nothing; F5 was never enabled, so only F8 and
        ' Shift+F5 reach Frmプリント範囲_Out.
        mdlg.Fkey(3) = False
        mdlg.Fkey(13) = False
        mdlg.txt店舗From.Text = "2"

        PressKey(Keys.F3)
        PressKey(Keys.F5)
        PressKey(Keys.F1 Or Keys.Shift)
        PressKey(Keys.F8)
        PressKey(Keys.F5 Or Keys.Shift)

        Assert.Equal("2", mdlg.txt店舗From.Text)
        Assert.Equal(0, mintNew)
        Assert.Equal({8, 17}, mlstOut)
        Assert.Empty(Application.OpenForms.OfType(Of cls共通.mFrmPassWord))
    End Sub

End Class
