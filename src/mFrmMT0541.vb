' Runs a price-change CSV screen that delegates all data entry to the shared range form
' gFrmプリント範囲. Load opens or adopts the database connection and gives it to the helper objects. It
' reads company settings and tax data, then turns the Shift_JIS screen-definition XML into the
' global item, check, radio and header arrays. Shown hands those arrays to the range form, sets
' its function keys and blocks in ShowDialog. The range form's events call back here, and
' gFrmプリント範囲_Out checks the input, fills gdtbMain keyed by store and product, sorts it, then
' writes CSV or opens the report form. Closing the range form closes this form, whose FormClosed
' writes settings back and releases the shared objects.
Option Strict Off
Option Explicit On

Public Class mFrmMT0541
    '=========================================================
    '  FORM_NAME = mFrmMT0541
    '=========================================================

    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path with a leading backslash. subXml_画面定義_Read appends it to gstrAPL_PATH, so the
    ''' definition file lives under the startup folder. The same relative path is handed to the
    ''' range form in Shown.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT0541_価格変更ＣＳＶ作成.xml"
    Private mstrXml画面定義_File As String '画面定義xmlファイル
    ''' <summary>
    ''' One encoding for both the read in subXml_画面定義_Read and the default file written by
    ''' subXML_NoFile, so a file this form creates reads back with the same characters.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Public mXml画面定義 As XmlData
    ''' <summary>
    ''' Built for XmlData, so the XML elements must match that structure's public string fields.
    ''' Renaming a field breaks existing definition files.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
    '件数カウント
    Dim mdecRec_Cnt As Decimal
    Dim mdecRec_Cnt_M As Decimal
    Dim mdecRec_Cnt_T As Decimal
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String

    Private mintBakGot_e As Int32
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False


    ''' <summary>
    ''' One comma-separated definition line per screen element. Element 0 of each line is a
    ''' placeholder that the converters skip, and the converters read fields by fixed position.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' Runs when Shown calls Me.Close after the range form returns, or when 終了 closes both forms.
    ''' </summary>
    Private Sub mFrmMT0541_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '===================================================================
        'メニューＦＯＲＭ Form_Unload処理
        '
        '変更履歴　：V1.0.0 XX.XX XXXX 新規作成
        '===================================================================
        '本処理を抜ける時は必ずこれを実行する。またこの処理は最後に行う。
        With gobjCommDB
            ' Writes the current staff number back as five digits, e.g. 42 becomes "00042". It
            ' also writes the level and the last CSV folder, which subＣＳＶ書出処理 updates after an
            ' export. These are set before psb共通終了 runs.
            .Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
            .Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
            .Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
            .psb共通終了() '共通終了処理
        End With
        ' mblnDBOpen is True only when Load opened the connection itself. A connection adopted
        ' from mcnnMate is left open for whoever supplied it.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' Drops every global helper that Load wired to the connection. Any later use of them after
        ' this form closes would meet Nothing.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjSyohn = Nothing
        gobjSyohn_h = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
        gobjSNAME = Nothing
        gobjTAXMF = Nothing
    End Sub

    ''' <summary>
    ''' Prepares global state in a fixed order. Common start and the connection come first, then the
    ''' master lookups that need the connection, then the screen definitions that Shown depends on.
    ''' Any failure in common start or DB open ends the process with End.
    ''' </summary>
    Private Sub mFrmMT0541_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '===================================================================
        'メニューＦＯＲＭ Form_Load処理
        '
        '機能　　　：画面ロード直後の処理
        '変更履歴　：V1.0.0 XX.XX XXXX 新規作成
        '===================================================================

        gstrVER = " Ver " & Me.ProductVersion

        '現在パス取得
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath
        ' The common object needs the startup path before pfc共通開始, which runs on the next line.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the whole application at once, so FormClosed cleanup never runs on this path.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'OracleDB Open
        If mcnnMate.State = ConnectionState.Closed Then
            ' No open connection exists yet, so one is opened through gobjCommDB and copied into
            ' mcnnMate. mblnDBOpen records that this form owns it.
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If
        Else
            ' A connection is already open, so the common object reuses it and mblnDBOpen stays
            ' False. FormClosed then leaves it open.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master-access helper shares the one connection. None of them opens its own, so
        ' this block must follow the open above.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn_h.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjTAXMF.mcnnMate = gobjCommDB.mcnnMate

        ' Also gives the helpers the common object, for its settings and messages. gobjSystm,
        ' gFrmMs_Get and gFrm集計明細 receive only the connection.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohn_h.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB
        gobjTAXMF.mobjcommDB = gobjCommDB

        'PG起動時刻セット
        gobjCommDB.pfcGetSysdate()
        ' Start date and time are first taken from the database clock. They are overwritten
        ' further down with the local clock.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期設定値取得
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Copies the initial-settings XML values into globals read all over the program. For
        ' example, gintIni処理店舗 later decides whether the store range is typed or fixed.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗

        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル


        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        gintIniMATE = gobjCommDB.Xml初期設定.XmlMATE

        ' Defaults to 0. It stays 0 unless the lookup below succeeds.
        gintSyohnTenpoLock = 0

        With gobjSNAME
            ' Lookup key is company, main 999, sub 40. On success its VALUE1 becomes
            ' gintSyohnTenpoLock; subRowData_Syori_0 later uses this to decide whether product
            ' rows are merged under the typed store.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40

            If .fncその他名_get() = True Then
                gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        ' The product helper receives the same lock value, so its own lookups follow the same
        ' rule.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        ' Tax code 1 for this company. If the lookup fails, gdecTax, gdecTaxN and gintHasuu keep
        ' whatever values they held. fncCSV_Write_Item uses gdecTaxN and gintHasuu for its price
        ' conversions.
        ReDim gobjTAXMF.mudtTAXMF(0)
        gobjTAXMF.mudtTAXMF(0).mintKAISYA = gintIni会社
        gobjTAXMF.mudtTAXMF(0).mintCD = 1
        If gobjTAXMF.fnc税_get() = True Then
            gobjCommDB.pfcGetSysdate()
            gdecTax = gobjTAXMF.mudtTAXMF(0).mdecRITU1 '消費税率(含)
            gdecTaxN = gobjTAXMF.mudtTAXMF(0).mdecRITU2   '消費税率(抜)
            gintHasuu = gobjTAXMF.mudtTAXMF(0).mintHASU
        End If

        ' Same lookup pattern with sub 79. VALUE1 becomes gintTANI, or 0 when the lookup fails.
        gintTANI = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 79

            If .fncその他名_get() = True Then
                gintTANI = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' The command line must be captured before the definition read, because subXml_to_項目Data
        ' splits mstrCommand into gudtCommandData at its end.
        mstrCommand = Command()

        ' Fills gudt項目Data and the check, radio and header arrays. Shown passes these to the range
        ' form, so this read must finish during Load.
        Call subXml_画面定義_Read()

        ' Clears the system record, then reads it for this company. The fiscal start and closing
        ' day feed the date manager used when setting default dates.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日
        ' Replaces the database-clock values with the local clock, as yyyyMMdd and HHmmss numbers.
        ' gFrmプリント範囲_Disp_New_Go later passes the date to gobj日付管理.
        gintSTART_Date = Format(Now, "yyyyMMdd")
        gintSTART_Time = Format(Now, "HHmmss")


        ' Builds the gdtbMain and gdtbSyohn_H columns once. Both routines add columns, so a second
        ' call on the same tables would throw on the duplicate names.
        Call subMainDataTable_Set()

        Call subSyohn_HDataTable_Set()

        gdtbSyohn_H.Clear()

    End Sub

    ''' <summary>
    ''' Runs once the window is visible. It configures the range form, then blocks in ShowDialog, so
    ''' this form stays behind the range form until that form closes.
    ''' </summary>
    Private Sub FrmMT0541_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '===================================================================
        'メニューＦＯＲＭ Form_Activate処理
        '
        '機能　　　：画面表示後の処理
        '変更履歴　：V1.0.0 XX.XX XXXX 新規作成
        '===================================================================
        Dim i As Integer

        ' Every range-form event is routed to a method of this class. Those methods work on
        ' gFrmプリント範囲 and the globals, not on this form's controls.
        With gFrmプリント範囲
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            ' The range form gets the same relative definition path that this form used.
            .mstr画面定義_File = mstr画面定義_File

            ' Each definition array loaded in Load is handed to the range form, which builds its
            ' fields and boxes from them.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            ' Item 0 is the title line. Its Memo1 column, trimmed at the end, becomes the report
            ' title used for the window text, the header panel and the CSV and PDF names.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            ' Full-width and half-width spaces are removed. The default title "棚 卸 記 入 表" becomes
            ' "棚卸記入表", and the window reads PGMID followed by that.
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header panel slots 0 to 8 carry title, name, version and the store, terminal and
            ' staff labels with their values. Slot 11 shows a printer only when the definition
            ' names one.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ' Configures the function-key panel: labels F1 to F12, colours and enabled flags. Only
            ' 終了 and ＣＳＶ start enabled here. The Fkey overrides below decide what the user can
            ' actually press.
            .CntFP.mcntFP_Init() 'ファンクションキー初期化
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            .CntFP.mcntFPintF_FUNC(C_F印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = False
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ
            ' Slot 9 uses a literal index and the CSV colours. Its enabled flag is False, and
            ' Fkey(9) copies that.
            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(C_F実行) = False
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Fkey mirrors the panel's enabled flags for all 24 slots. The overrides below then
            ' change individual keys.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' Re-shows the staff number as five digits, e.g. 7 becomes "00007", replacing the
            ' "####0" form set above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Final key state: 終了, 中止, ＣＳＶ, 担当 and 設定 are on, and 表示, 即印字, ＰＤＦ and 実行 are off.
            ' gFrmプリント範囲_Out still holds branches for the disabled keys.
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = False
            .Fkey(C_F即印刷) = False
            .Fkey(C_FＰＤＦ) = False
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F実行) = False
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True

            .subFkey_Function()

            ' Turns the first command token into gint処理タイプ. It must run after subXml_to_項目Data has
            ' split the command line.
            Call subCommand_処理()

            Call SubSNAME_Get() '名称マスター項目取得

            ' Marks the first option of radio group 1 as checked before the dialog builds its
            ' boxes.
            .gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True

            ' Blocks until the range form closes. Every export happens inside this call through
            ' the event handlers wired above.
            .ShowDialog()

            ' Closing runs the FormClosed cleanup. Mono ignores Close on a disabled form.
            Me.Enabled = True
            Me.Close()

        End With

    End Sub
    Private Sub subCommand_処理()
        ' An empty first token gives type 0. Otherwise Val reads the leading digits, e.g. "3"
        ' gives 3, "2x" gives 2 and "x" gives 0.
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrCommand)
        End If

    End Sub

    '===================================================================
    'ＸＭＬ画面定義ファイル Read
    '
    '変更履歴　：V1.0.0 XX.XX XXXX 新規作成
    '===================================================================
    Private Sub subXml_画面定義_Read()
        ' Full path = startup folder + relative path. When the file is missing, subXML_NoFile
        ' writes its defaults to this same path.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Deserialises the whole file into mXml画面定義, then converts it. On any exception,
                ' message 90 is shown and the form is closed, and the conversion does not run.
                Me.mXml画面定義 = CType(Me.serializer.Deserialize(sr), XmlData)
                sr.Close()

                Call subXml_to_項目Data()

            Catch e As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Me.Close()
            End Try
        Else
            ' With no file, defaults are written first and then converted, so the same conversion
            ' runs on both paths.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub

    Private Sub subXML_NoFile()
        '初期値設定
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,棚 卸 記 入 表                                        ,                  ,"
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000000,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0220,0200,0003,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0001,006,0220,0250,0004,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0001,007,0220,0300,0005,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0001,008,0220,0350,0006,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,棚番号 :   ,0001,015,0220,0400,0007,0001,0999,00001,0000,棚番号　　            ,000000001,0000000000000,0000099999999,0000000008,00000000,棚番号を設定してください。　０－９９９９９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' The product-number default has a blank From and a "z" run as To. sub各項目定義変換処理 keeps this
        ' item as strings, because the blank field cannot become a number.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        ' Check and radio lines hold index 1 flag, index 2 group caption, indexes 3-6 box position
        ' and size, then eight groups of four (flag, X, Y, caption). The trailing comma adds one
        ' empty element.
        mXml画面定義.Xmlチェック1 = "Dummy,0,対象商品　　,220,500,590,062,1,152,024,実デーダー,1,388,024,商品マスター,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ1 = "  Dummy,1,対象商品　　,220,500,590,062,1,152,024,実ﾃﾞｰﾀｰ,1,388,024,商品ﾏｽﾀｰ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗:,棚番:,部門,商品,商品名称,在庫数,単位,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,店舗,店舗名称,棚番,部門,部門名称,商品,商品名称,メーカー,メーカー名称,在庫数,実在庫,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""
        ' Overwrites any existing file. The write uses the same Shift_JIS encoding that the reader
        ' uses.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Splits each definition line on commas and sends the pieces to the converter for its kind.
    ''' The item converters write into gudt項目Data at the C_ index of each field, and item 0 is the
    ''' title.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '項目名,   Flag, Key, PosX, PosY, Inde, Down, Tabs, Home, Order, Note, NoteContents

        gudt項目Data(0).mintHome = 14 'タイトル行Max
        Dim strSplit() As String

        ' vbBinaryCompare splits on the exact comma character. Element 0 of each result is the
        ' "Dummy" placeholder.
        strSplit = Split(mXml画面定義.Xmlタイトル, ",", , vbBinaryCompare)        'タイトル
        Call sub各項目定義変換処理(strSplit, 0)
        strSplit = Split(mXml画面定義.Xml店舗, ",", , vbBinaryCompare)        '店舗
        Call sub各項目定義変換処理(strSplit, C_店舗)
        strSplit = Split(mXml画面定義.Xml年月, ",", , vbBinaryCompare)        '年月
        Call sub各項目定義変換処理(strSplit, C_年月)
        strSplit = Split(mXml画面定義.Xml日付, ",", , vbBinaryCompare)        '日付
        Call sub各項目定義変換処理(strSplit, C_日付)
        strSplit = Split(mXml画面定義.Xml大分類, ",", , vbBinaryCompare)        '大分類
        Call sub各項目定義変換処理(strSplit, C_大分)
        strSplit = Split(mXml画面定義.Xml分類, ",", , vbBinaryCompare)        '分類
        Call sub各項目定義変換処理(strSplit, C_分類)
        strSplit = Split(mXml画面定義.Xml部門, ",", , vbBinaryCompare)        '部門
        Call sub各項目定義変換処理(strSplit, C_部門)
        strSplit = Split(mXml画面定義.Xml仕入先, ",", , vbBinaryCompare)        '仕入先
        Call sub各項目定義変換処理(strSplit, C_仕入先)
        strSplit = Split(mXml画面定義.Xmlメーカー, ",", , vbBinaryCompare)        'メーカー
        Call sub各項目定義変換処理(strSplit, C_メーカー)
        strSplit = Split(mXml画面定義.Xml商品, ",", , vbBinaryCompare)        '商品
        Call sub各項目定義変換処理(strSplit, C_商品)
        strSplit = Split(mXml画面定義.Xml得意先, ",", , vbBinaryCompare)        '得意先
        Call sub各項目定義変換処理(strSplit, C_得意先)
        strSplit = Split(mXml画面定義.Xml担当者, ",", , vbBinaryCompare)        '担当者
        Call sub各項目定義変換処理(strSplit, C_担当者)
        strSplit = Split(mXml画面定義.Xmlクラス, ",", , vbBinaryCompare)        'クラス
        Call sub各項目定義変換処理(strSplit, C_クラス)
        strSplit = Split(mXml画面定義.Xml委託, ",", , vbBinaryCompare)        '委託
        Call sub各項目定義変換処理(strSplit, C_委託)
        strSplit = Split(mXml画面定義.Xmlレポート, ",", , vbBinaryCompare)        'レポート
        Call sub各項目定義変換処理(strSplit, C_レポート)
        strSplit = Split(mXml画面定義.Xmlレジ, ",", , vbBinaryCompare)        'レジ
        Call sub各項目定義変換処理(strSplit, C_レジ)
        strSplit = Split(mXml画面定義.Xml品番, ",", , vbBinaryCompare)        '品番
        Call sub各項目定義変換処理(strSplit, C_品番)
        strSplit = Split(mXml画面定義.Xmlカラー, ",", , vbBinaryCompare)        'カラー
        Call sub各項目定義変換処理(strSplit, C_カラー)
        strSplit = Split(mXml画面定義.Xmlサイズ, ",", , vbBinaryCompare)        'サイズ
        Call sub各項目定義変換処理(strSplit, C_サイズ)
        strSplit = Split(mXml画面定義.Xml季節, ",", , vbBinaryCompare)        '季節
        Call sub各項目定義変換処理(strSplit, C_季節)
        strSplit = Split(mXml画面定義.Xml年月日, ",", , vbBinaryCompare)        '年月日
        Call sub各項目定義変換処理(strSplit, C_年月日)
        strSplit = Split(mXml画面定義.Xml年月日２, ",", , vbBinaryCompare)        '年月日
        Call sub各項目定義変換処理(strSplit, C_年月日２)
        strSplit = Split(mXml画面定義.Xml年月日３, ",", , vbBinaryCompare)        '年月日
        Call sub各項目定義変換処理(strSplit, C_年月日３)
        strSplit = Split(mXml画面定義.Xml年月日４, ",", , vbBinaryCompare)        '年月日
        Call sub各項目定義変換処理(strSplit, C_年月日４)

        strSplit = Split(mXml画面定義.Xmlチェック1, ",", , vbBinaryCompare)        'チェックボックス 1
        Call subチェックボックス定義変換処理(strSplit, C_チェック1)
        strSplit = Split(mXml画面定義.Xmlチェック2, ",", , vbBinaryCompare)        'チェックボックス 2
        Call subチェックボックス定義変換処理(strSplit, C_チェック2)

        strSplit = Split(mXml画面定義.Xmlラジオ1, ",", , vbBinaryCompare)        'ラジオボックス 1
        Call subラジオボックス定義変換処理(strSplit, C_ラジオ1)
        strSplit = Split(mXml画面定義.Xmlラジオ2, ",", , vbBinaryCompare)        'ラジオボックス 2
        Call subラジオボックス定義変換処理(strSplit, C_ラジオ2)
        strSplit = Split(mXml画面定義.Xmlラジオ3, ",", , vbBinaryCompare)        'ラジオボックス 3
        Call subラジオボックス定義変換処理(strSplit, C_ラジオ3)

        strSplit = Split(mXml画面定義.Xml帳票ヘッダーA, ",", , vbBinaryCompare)        '帳票ヘッダー定義A
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー1)
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーB, ",", , vbBinaryCompare)        '帳票ヘッダー定義B
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー2)
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーC, ",", , vbBinaryCompare)        '帳票ヘッダー定義C
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー3)
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーD, ",", , vbBinaryCompare)        '帳票ヘッダー定義D
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー4)
        ' The printer name is taken as a whole string, with no splitting.
        gstrPrinterNm = mXml画面定義.Xmlプリンター        'プリンター
        ' The command line is split on commas too. Up to five tokens go to gudtCommandData(1) to
        ' (5), and an empty command line yields one empty token.
        strSplit = Split(mstrCommand, ",", , vbBinaryCompare)
        Call subＣｏｍｍａｎｄ項目定義変換処理(strSplit)

    End Sub
    ''' <summary>
    ''' Reads fixed positions 1 to 38, so a definition line must split into at least 39 pieces or
    ''' this throws. Flags such as "1" and "0" become True and False through Option Strict Off
    ''' conversion.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim

        End With
    End Sub

    ''' <summary>
    ''' Same positional layout and 39-piece minimum as the check-box converter, but it writes into
    ''' the radio-box array.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim

        End With
    End Sub

    '項目名,   Flag, Key, PosX, PosY, Inde, Down, Tabs, Home, Order, Note, NoteContents,ToTxtFlag, InitFrom, InitTo, Max,      Copy, Memo1,       Memo2

    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)

            ' The From-To flag is honoured only for fields with Flag 1. Any other flag forces 0,
            ' so sub集計明細_共通項目作成 builds a single-value range for those fields.
            If .mintFlag = 1 Then
                .mintToTxtFlag = strData(12)

            Else
                .mintToTxtFlag = 0
            End If
            ' Only the product-number item keeps its initial bounds as text, with the To value
            ' trimmed. Every other item converts them to numbers, which would fail on blank text.
            If intI = C_品番 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = strData(13)
                .mlngInitTo = strData(14)
            End If
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With


        End Sub
    ''' <summary>
    ''' Token i goes to slot i+1. Tokens after the fifth are ignored, and slots with no token keep
    ''' their earlier value.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim i As Integer

        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next i

    End Sub

    '===================================================================
    '帳票ヘッダーの項目定義変換
    '   strData  : 項目データ
    '   intI     : Index番号
    '機能 : 項目データをエレメントにセットする
    '
    '変更履歴：V1.0.0 XX.XX XXXX 新規作成
    '===================================================================
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Header names come from positions 1 to 30, so a header line must split into at least 31
        ' pieces.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)  '1
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub
    ''' <summary>
    ''' Raised by the range form when shown. It repaints the title and puts the cursor in the store
    ''' From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub

    ''' <summary>
    ''' Sets the start date on the date manager and shows the date it derives. The eight-digit
    ''' result is formatted "0000/00/00", which puts slashes after the fourth and sixth digits.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gobj日付管理
            .mintStartDate = gintSTART_Date
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
        End With

        ' Store From defaults to this terminal's configured store.
        gFrmプリント範囲.txt店舗From.Text = Format(gintIni店舗, "#0")

        With gFrmプリント範囲

            ' When gintIni処理店舗 is 99999, focus goes to store From if that field is enabled (Flag
            ' 1) and otherwise to the date. Any other value sends focus to the 日付From box.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(C_店舗).mintFlag = 1 Then
                    .txt店舗From.Focus()
                    .txt店舗From.SelectAll()
                Else
                    .txt年月日From.Focus()
                End If
            Else
                .txt日付From.Focus()
            End If

        End With
    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
        End With
    End Sub

    ''' <summary>
    ''' The range form can raise this while it is closing, so a missing form is checked first.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        If gFrmプリント範囲 Is Nothing = True Then
            Exit Sub
        End If

        With gFrmプリント範囲

            If .mblnChk_Cancel = False Then

                End If

            ' The cancel flag is cleared after every focus loss, so it affects only the one exit
            ' it was set for.
            .mblnChk_Cancel = False
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        With gFrmプリント範囲

            Select Case e

                Case 1

                Case 2

                Case 3

                Case 4

                Case 5

            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        With gFrmプリント範囲

            Select Case e

                Case 1

                Case 2

                Case 3

                Case 4

                Case 5

            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        With gFrmプリント範囲

            Select Case e

                Case 1

                Case 2

                Case 3

                Case 4

                Case 5

            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        With gFrmプリント範囲

            Select Case e

                Case 1

                Case 2

                Case 3

                Case 4

                Case 5

            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        With gFrmプリント範囲

            Select Case e

                Case 1

                Case 2

                Case 3

                Case 4

                Case 5

            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
    End Sub

    ''' <summary>
    ''' Exports gdtbMain as CSV. It shows the save dialog through the common object, writes the
    ''' header and rows when the status is 0, and reports the status through the range form's
    ''' message line.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        '----- 変数定義 -----
        Dim intMSG As Integer      '処理フラグ


        'パスの取り込み
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Dialog title and default file name both come from the space-free report title. The name
        ' becomes title + "_" + PGMID + ".csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 reopens the folder used last. Any other value starts in the configured
        ' default CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' With system type 1, the final target is fixed from the chosen folder and name before the
        ' dialog. The write itself then goes to a per-user folder under the startup path, and the
        ' copy at the end moves it to the target.
        If gobjCommDB.gintSYS_TYPE = 1 Then
            gstrTS_File = gobjCommDB.mstrCSV_Write_Path + "\" + gobjCommDB.mstrCSV_Write_Name
            gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
            gobjCommDB.mstrCSV_Write_Path = gstrAPL_PATH & "\" & gobjCommDB.mstrUSER_DIR & "\" & gobjCommDB.gstrUSER_ID
            gstrWork_File = gobjCommDB.mstrCSV_Write_Path & "\" & gobjCommDB.mstrCSV_Write_Name
        End If


        ' Shows the save dialog; its status is read right after.
        gobjCommDB.pfcCSV_Write_Main()
        'CSVﾌｧｲﾙ作成
        intMSG = gobjCommDB.mintCSV_Write_Status

        Select Case intMSG

            Case 0  '-- CSVﾌｧｲﾙ作成完了
                With gobjCommDB
                    If .FncGET_MSG(26, 26) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
                ' The header must be written before the rows. A failed header skips the rows, and
                ' the completion message is shown only when both succeed.
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Remembered only when the header and every row were written; with system
                        ' type 1 the folder is the per-user one, so the copy's folder stays remembered.
                        If gobjCommDB.gintSYS_TYPE = 0 Then gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If

            Case 1  '-- CSVﾌｧｲﾙ作成不可
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case 2  '-- CSVﾌｧｲﾙ重複使用
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case Else
                '-- CSVﾌｧｲﾙ作成ｷｬﾝｾﾙ
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
        ' Runs only when the file was created (status 0); a cancelled or failed export leaves the
        ' target as it was. Any existing target is deleted before the copy.
        If gobjCommDB.gintSYS_TYPE = 1 And intMSG = 0 Then
            If System.IO.File.Exists(gstrTS_File) = True Then
                System.IO.File.Delete(gstrTS_File)
            End If

            System.IO.File.Copy(gstrWork_File, gstrTS_File, True)
        End If
    End Sub

    ''' <summary>
    ''' Writes the title line, then the column-name line. It returns True only when both writes
    ''' succeed, and each failure path shows message 20 once.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        '-----CSVﾌｧｲﾙヘッダー書込ブロック-----'
        '----- 変数定義 -----
        Dim strHeaderTitle As String

        ' e.g. title "棚 卸 記 入 表" and PGMID P gives "棚卸記入表(P)".
        strHeaderTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")"

        'ＣＳＶ書出の為、見出し書込
        '---ＣＳＶ項目書込 (見出し)---
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHeaderTitle) Then

            'ヘッダータイトル出力
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then

                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function

    ''' <summary>
    ''' Builds the column-name line from header definition B. It has to produce the same columns in
    ''' the same order as fncCSV_Write_Item writes each row.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        '-----CSVﾌｧｲﾙヘッダータイトル書込ブロック-----'
        '----- 変数定義 -----
        Dim strData As String       '出力項目データ
        Dim intL As Integer

        strData = ""
        intL = C_ヘッダー2
        ' Name 2 is skipped. Names 1 and 3-6 line up with store, department, department name,
        ' product and product name in each row.
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm1 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm3 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm4 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm5 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm6 & ","
        ' MATE mode 2 adds names 7-9 for the three product-number, colour and size columns that
        ' the rows add in the same mode.
        If gintIniMATE = 2 Then
            strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm7 & ","
            strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm8 & ","
            strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm9 & ","
        End If
        ' Names 10-16 line up with the sale tax code, sale price, second sale price, converted
        ' sale price, cost, second cost and converted cost. That gives 15 columns in mode 2 and 12
        ' otherwise.
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm10 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm11 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm12 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm13 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm14 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm15 & ","
        strData = strData & gudt帳票ヘッダー項目Data(intL).mstrHeaderNm16 & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then

            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function
    ''' <summary>
    ''' Writes one CSV line per gdtbMain row, in the table's sorted order. It stops at the first
    ''' failed write and returns False, leaving the lines already written in place.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        'メイン集計データの明細データ出力
        Dim intI As Integer
        Dim intL As Integer
        Dim strData As String
        Dim strBumon_nm As String = "" '部門名称
        Dim dec変換後TAX As Decimal
        Dim dtROW As DataRow

        With gFrmプリント範囲
            ' Progress maximum is the last row index. An empty table would give -1, but Fncデータ取得実行
            ' returns False for empty results, so this export is never reached with one.
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0

            fncCSV_Write_Item = True

            intI = 0

            For intL = 0 To gdtbMain.Rows.Count - 1
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intL
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                dtROW = gdtbMain.Rows(intL)
                strData = ""
                strData = strData & Format(CInt(dtROW("TENPO")), "#0") & ","
                strData = strData & Format(CInt(dtROW("BUMON")), "#0") & ","
                ' The department name is looked up only when the department differs from the
                ' previous row's. The sort by store and department keeps equal departments
                ' together, and since intI starts at 0, department 0 never triggers a lookup.
                If intI <> CInt(dtROW("BUMON")) Then
                    strBumon_nm = fncBumon_Nm_Get(CInt(dtROW("BUMON"))) '部門名称取得
                    intI = CInt(dtROW("BUMON"))
                End If
                strData = strData & strBumon_nm & ","
                ' Product codes are written with a leading "@" and no leading zeros, e.g. 4901234
                ' gives "@4901234".
                strData = strData & "@" & Format(CLng(dtROW("SYOHN")), "#0") & ","
                strData = strData & CStr(dtROW("NAME")) & ","
                If gintIniMATE = 2 Then
                    strData = strData & CStr(dtROW("HINBAN")) & ","
                    strData = strData & CStr(dtROW("COLOR")) & ","
                    strData = strData & CStr(dtROW("SSIZE")) & ","
                End If
                ' CInt rounds the decimal prices to whole numbers before formatting. For example,
                ' 1980.6 is written as 1981.
                strData = strData & Format(CInt(dtROW("URITAX")), "#0") & ","
                strData = strData & Format(CInt(dtROW("UKIN")), "#0") & ","
                strData = strData & Format(CInt(dtROW("UKINS")), "#0") & ","
                ' Sale tax code 2 keeps the price as stored. Code 9 defers to the department's own
                ' sale tax code. Any other code converts the price through gobjTax with 0 decimal
                ' places.
                If CInt(dtROW("URITAX")) = 2 Then
                    dec変換後TAX = CDec(dtROW("UKIN"))

                ElseIf CInt(dtROW("URITAX")) = 9 Then
                    ' The department helper's array is reset to one entry for this lookup, so its
                    ' earlier contents are lost.
                    ReDim gobjBumon.mudtBUMON(0)
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = CInt(dtROW("Bumon"))
                    ' If fnc部門_get fails, the price is converted as for any other code.
                    If gobjBumon.fnc部門_get AndAlso gobjBumon.mudtBUMON(0).mintURITAX = 2 Then
                        dec変換後TAX = CDec(dtROW("UKIN"))
                    Else
                        gobjTax.mdecTAXOutData = CDec(dtROW("UKIN"))
                        gobjTax.mintTAX = gdecTaxN
                        gobjTax.mintInType = gintHasuu
                        gobjTax.mintInKeta = 0
                        gobjTax.subTAXIN()
                        dec変換後TAX = gobjTax.mdecTAXInData

                    End If
                Else
                    gobjTax.mdecTAXOutData = CDec(dtROW("UKIN"))
                    gobjTax.mintTAX = gdecTaxN
                    gobjTax.mintInType = gintHasuu
                    gobjTax.mintInKeta = 0
                    gobjTax.subTAXIN()
                    dec変換後TAX = gobjTax.mdecTAXInData
                End If

                ' The converted sale price is also forced to a whole number before it is written.
                strData = strData & Format(CInt(dec変換後TAX), "#0") & ","
                ' Costs keep two decimals, e.g. 123.456 is written as "123.46".
                strData = strData & Format(CDec(dtROW("DKIN")), "#0.00") & ","
                strData = strData & Format(CDec(dtROW("DKINS")), "#0.00") & ","
                ' Same decision as for the sale price, driven by the cost tax code and the
                ' department's cost tax code. Here the conversion keeps 2 decimal places.
                If CInt(dtROW("SIRTAX")) = 2 Then
                    dec変換後TAX = CDec(dtROW("DKIN"))
                Else

                    If CInt(dtROW("SIRTAX")) = 9 Then
                        ReDim gobjBumon.mudtBUMON(0)
                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = CInt(dtROW("Bumon"))
                        ' If this lookup fails, the price is converted as for any other code.
                        If gobjBumon.fnc部門_get AndAlso gobjBumon.mudtBUMON(0).mintSIRTAX = 2 Then
                            dec変換後TAX = CDec(dtROW("DKIN"))
                        Else
                            gobjTax.mdecTAXOutData = CDec(dtROW("DKIN"))
                            gobjTax.mintTAX = gdecTaxN
                            gobjTax.mintInType = gintHasuu
                            gobjTax.mintInKeta = 2
                            gobjTax.subTAXIN()
                            dec変換後TAX = gobjTax.mdecTAXInData
                        End If
                    Else
                        gobjTax.mdecTAXOutData = CDec(dtROW("DKIN"))
                        gobjTax.mintTAX = gdecTaxN
                        gobjTax.mintInType = gintHasuu
                        gobjTax.mintInKeta = 2
                        gobjTax.subTAXIN()
                        dec変換後TAX = gobjTax.mdecTAXInData
                    End If
                End If

                strData = strData & Format(dec変換後TAX, "#0.00") & ","
                If FncCSV_Write(strData) = False Then
                    fncCSV_Write_Item = False
                    Exit Function
                End If
            Next intL
        End With
    End Function
    ''' <summary>
    ''' Writes one line and returns its success. On failure it shows message 20, so a failed export
    ''' shows exactly one message.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        Dim blnRtn As Boolean = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
            blnRtn = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            blnRtn = False
        End If

        Return blnRtn
    End Function

    ''' <summary>
    ''' Merges extracted rows into gdtbMain. Type 0 reads gdtbSyohn and type 1 reads the aggregate
    ''' form's output table, and both skip rows whose product code is 0.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        Dim intLoop As Integer
        Dim intMax As Integer
        Dim dtROW As DataRow
        Select Case intType

            Case 0

                intMax = gdtbSyohn.Rows.Count

                For intLoop = 0 To intMax - 1
                    dtROW = gdtbSyohn.Rows(intLoop)
                    If CLng(dtROW("SYOHN")) = 0 Then
                    Else
                        Call subRowData_Syori_0(gdtbSyohn.Rows(intLoop))
                    End If
                Next



            Case 1
                With gFrm集計明細
                    intMax = .gudtOutTable_1.Rows.Count
                    For intLoop = 0 To intMax - 1
                        dtROW = .gudtOutTable_1.Rows(intLoop)
                        If CLng(dtROW("GSYOHN")) = 0 Then
                        Else
                            Call subRowData_Syori(.gudtOutTable_1.Rows(intLoop))
                        End If
                    Next intLoop
                End With

        End Select


    End Sub

    ''' <summary>
    ''' Adds a gdtbMain row for each new (store, product) key. A row whose key already exists is
    ''' ignored, so the first row seen keeps its values.
    ''' </summary>
    Private Sub subRowData_Syori_0(ByVal dROW As DataRow)
        Dim key(1) As Object
        Dim rowFind As DataRow

        ' With the lock at 1, every row goes under the store typed in the From box. Products from
        ' stores 5 and 7 with From "3" both become key (3, product) and merge into one row.
        If gintSyohnTenpoLock = 1 Then
            key(0) = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            key(0) = CInt(dROW("TENPO"))
        End If

        key(1) = CLng(dROW("SYOHN"))
        ' Find needs the primary key set by subMainDataTable_Set, and the key order must match it:
        ' store first, then product.
        rowFind = gdtbMain.Rows.Find(key)

        If rowFind Is Nothing Then
            rowFind = gdtbMain.NewRow
            If gintSyohnTenpoLock = 1 Then
                rowFind("TENPO") = CInt(gFrmプリント範囲.txt店舗From.Text)
            Else
                rowFind("TENPO") = CInt(dROW("TENPO"))
            End If

            rowFind("SYOHN") = CLng(dROW("SYOHN"))
            rowFind("NAME") = CStr(dROW("NAME"))
            rowFind("BUMON") = CInt(dROW("BUMON"))
            rowFind("UKIN") = CDec(dROW("UKIN"))
            rowFind("UKINS") = CDec(dROW("UKINS"))
            rowFind("DKIN") = CDec(dROW("DKIN"))
            rowFind("DKINS") = CDec(dROW("DKINS"))
            rowFind("URITAX") = CInt(dROW("URITAX"))
            rowFind("SIRTAX") = CInt(dROW("SIRTAX"))
            rowFind("HINBAN") = CStr(dROW("Hinban"))
            rowFind("COLOR") = CStr(dROW("Color"))
            rowFind("SSIZE") = CStr(dROW("Ssize"))

            gdtbMain.Rows.Add(rowFind)
        End If
    End Sub


    ''' <summary>
    ''' Keys the aggregate row by its store and product. A new key creates a row, an existing key
    ''' only adds quantity.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal dROW As DataRow)
        Dim key(1) As Object
        Dim rowFind As DataRow

        gItemData.intTenpo = CInt(dROW("GTENPO"))
        gItemData.lngJan = CLng(dROW("GSYOHN"))
        key(0) = gItemData.intTenpo
        key(1) = gItemData.lngJan
        rowFind = gdtbMain.Rows.Find(key)

        If rowFind Is Nothing Then
            rowFind = gdtbMain.NewRow
            ' Insert copies everything except the keys from gItemData, so gItemData must already
            ' describe this product, for instance after SubSyohn_Get. The update then adds this
            ' row's quantity.
            Call subMain_Insert(rowFind, dROW)
            Call subMain_Update(rowFind, dROW)
            gdtbMain.Rows.Add(rowFind)
        Else
            Call subMain_Update(rowFind, dROW)
        End If
    End Sub


    Private Sub subMain_Insert(ByVal rowFind As DataRow, ByVal dRow As DataRow)

        rowFind("TENPO") = CInt(dRow("GTENPO"))
        rowFind("SYOHN") = CLng(dRow("GSYOHN"))
        rowFind("BUMON") = gItemData.intBumon
        rowFind("MAKER") = gItemData.intMaker
        rowFind("TANA") = gItemData.intTana
        rowFind("UKIN") = gItemData.decUkin
        rowFind("UKINS") = gItemData.decUkins
        rowFind("DKIN") = gItemData.decDkin
        rowFind("DKINS") = gItemData.decDkins
        rowFind("URITAX") = gItemData.intURITAX
        rowFind("SIRTAX") = gItemData.intSIRTAX
        rowFind("HINBAN") = gItemData.strHinban
        rowFind("COLOR") = gItemData.strColor
        rowFind("SSIZE") = gItemData.strSsize
        rowFind("TANI") = gItemData.intTANI

    End Sub

    Private Sub subMain_Update(ByVal rowFind As DataRow, ByVal dRow As DataRow)

        ' Accumulates quantity. A new row starts at the column default 0, so quantities 5 then 3
        ' for one key give 8.
        rowFind("ZAIKO") = CDec(rowFind("ZAIKO")) + CDec(dRow("TOT1_KOSU"))

    End Sub

    ''' <summary>
    ''' Loads one product into gItemData. It tries the given store first and falls back to store 0.
    ''' When both lookups fail, gItemData takes the scratch row's column defaults: empty strings and
    ''' zeros.
    ''' </summary>
    Private Sub SubSyohn_Get(ByVal intTenpo As Integer, ByVal lngJan As Long)
        Dim rowC As DataRow

        ' The scratch row takes gdtbSyohn_H's schema and defaults but is never added to that
        ' table.
        rowC = gdtbSyohn_H.NewRow

        rowC("TENPO") = intTenpo
        rowC("SYOHN") = lngJan
        With gobjSyohn

            .sub商品_Clear_All()

            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTenpo
            .mudtSYOHN(0).mlngCD = lngJan
            If .fnc商品_get() = True Then

                rowC("NAME") = .mudtSYOHN(0).mstrNM
                rowC("BUMON") = .mudtSYOHN(0).mintBUMON
                rowC("MAKER") = .mudtSYOHN(0).mintMAKER
                rowC("TANA") = .mudtSYOHN(0).mintTANABAN
                rowC("UKIN") = .mudtSYOHN(0).mdecUKIN
                rowC("UKINS") = .mudtSYOHN(0).mdecUKINS
                rowC("DKIN") = .mudtSYOHN(0).mdecDKIN
                rowC("DKINS") = .mudtSYOHN(0).mdecDKINS
                rowC("URITAX") = .mudtSYOHN(0).mintURITAX
                rowC("SIRTAX") = .mudtSYOHN(0).mintSIRTAX
                rowC("HINBAN") = .mudtSYOHN(0).mstrHINBAN
                rowC("COLOR") = .mudtSYOHN(0).mstrCOLOR
                rowC("SSIZE") = .mudtSYOHN(0).mstrSSIZE
                rowC("TANI") = .mudtSYOHN(0).mintTANI

            Else

                ' Second attempt with store 0, keeping the same company and product code.
                .sub商品_Clear_All()

                .mudtSYOHN(0).mintKAISYA = gintIni会社
                .mudtSYOHN(0).mintTENPO = 0
                .mudtSYOHN(0).mlngCD = lngJan
                If .fnc商品_get() = True Then

                    rowC("NAME") = .mudtSYOHN(0).mstrNM
                    rowC("BUMON") = .mudtSYOHN(0).mintBUMON
                    rowC("MAKER") = .mudtSYOHN(0).mintMAKER
                    rowC("TANA") = .mudtSYOHN(0).mintTANABAN
                    rowC("UKIN") = .mudtSYOHN(0).mdecUKIN
                    rowC("UKINS") = .mudtSYOHN(0).mdecUKINS
                    rowC("DKIN") = .mudtSYOHN(0).mdecDKIN
                    rowC("DKINS") = .mudtSYOHN(0).mdecDKINS
                    rowC("URITAX") = .mudtSYOHN(0).mintURITAX
                    rowC("SIRTAX") = .mudtSYOHN(0).mintSIRTAX
                    rowC("HINBAN") = .mudtSYOHN(0).mstrHINBAN
                    rowC("COLOR") = .mudtSYOHN(0).mstrCOLOR
                    rowC("SSIZE") = .mudtSYOHN(0).mstrSSIZE
                    rowC("TANI") = .mudtSYOHN(0).mintTANI
                End If

            End If


        End With

        gItemData.strName = CStr(rowC("NAME"))
        gItemData.intBumon = CInt(rowC("BUMON"))
        gItemData.intMaker = CInt(rowC("MAKER"))
        gItemData.intTana = CInt(rowC("TANA"))
        gItemData.decUkin = CDec(rowC("UKIN"))
        gItemData.decUkins = CDec(rowC("UKINS"))
        gItemData.decDkin = CDec(rowC("DKIN"))
        gItemData.decDkins = CDec(rowC("DKINS"))
        gItemData.intURITAX = CInt(rowC("URITAX"))
        gItemData.intSIRTAX = CInt(rowC("SIRTAX"))
        gItemData.strHinban = CStr(rowC("HINBAN"))
        gItemData.strColor = CStr(rowC("COLOR"))
        gItemData.strSsize = CStr(rowC("SSIZE"))
        gItemData.intTANI = CInt(rowC("TANI"))

    End Sub


    ''' <summary>
    ''' Sets up gdtbMain's schema. The (TENPO, SYOHN) primary key lets Rows.Find locate rows, and
    ''' non-null defaults let the ZAIKO sum and the CSV conversions run on new rows.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        Dim PK(1) As DataColumn

        gdtbMain.Clear()

        PK(0) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        gdtbMain.Columns("TENPO").DefaultValue = 0

        PK(1) = gdtbMain.Columns.Add("SYOHN", GetType(System.Int64))
        gdtbMain.Columns("SYOHN").DefaultValue = 0

        ' Both key columns together must be unique, so one product can appear once per store.
        gdtbMain.PrimaryKey = PK

        gdtbMain.Columns.Add("TANA", GetType(System.Int32))
        gdtbMain.Columns("TANA").DefaultValue = 0
        gdtbMain.Columns.Add("BUMON", GetType(System.Int32))
        gdtbMain.Columns("BUMON").DefaultValue = 0
        gdtbMain.Columns.Add("MAKER", GetType(System.Int32))
        gdtbMain.Columns("MAKER").DefaultValue = 0
        gdtbMain.Columns.Add("NAME", GetType(System.String))
        gdtbMain.Columns("NAME").DefaultValue = ""
        gdtbMain.Columns.Add("BNAME", GetType(System.String))
        gdtbMain.Columns("BNAME").DefaultValue = ""
        gdtbMain.Columns.Add("MNAME", GetType(System.String))
        gdtbMain.Columns("MNAME").DefaultValue = ""
        gdtbMain.Columns.Add("ZAIKO", GetType(System.Decimal))
        ' Starts at 0 so that subMain_Update can add to it without a null check.
        gdtbMain.Columns("ZAIKO").DefaultValue = 0 '在庫数
        gdtbMain.Columns.Add("TANAKOSU", GetType(System.Decimal))
        gdtbMain.Columns("TANAKOSU").DefaultValue = 0 '実際計算値
        gdtbMain.Columns.Add("UKIN", GetType(System.Decimal))
        gdtbMain.Columns("UKIN").DefaultValue = 0
        gdtbMain.Columns.Add("UKINS", GetType(System.Decimal))
        gdtbMain.Columns("UKINS").DefaultValue = 0
        gdtbMain.Columns.Add("DKIN", GetType(System.Decimal))
        gdtbMain.Columns("DKIN").DefaultValue = 0
        gdtbMain.Columns.Add("DKINS", GetType(System.Decimal))
        gdtbMain.Columns("DKINS").DefaultValue = 0
        gdtbMain.Columns.Add("URITAX", GetType(System.Int32))
        gdtbMain.Columns("URITAX").DefaultValue = 0
        gdtbMain.Columns.Add("SIRTAX", GetType(System.Int32))
        gdtbMain.Columns("SIRTAX").DefaultValue = 0
        gdtbMain.Columns.Add("HINBAN", GetType(System.String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""
        gdtbMain.Columns.Add("COLOR", GetType(System.String))
        gdtbMain.Columns("COLOR").DefaultValue = ""
        gdtbMain.Columns.Add("SSIZE", GetType(System.String))
        gdtbMain.Columns("SSIZE").DefaultValue = ""
        gdtbMain.Columns.Add("TANI", GetType(System.Int32))
        gdtbMain.Columns("TANI").DefaultValue = 0


    End Sub
    ''' <summary>
    ''' Same key layout as gdtbMain, so a (store, product) pair identifies one row. The column
    ''' defaults also supply SubSyohn_Get's values when a product is not found.
    ''' </summary>
    Private Sub subSyohn_HDataTable_Set()

        Dim PK(1) As DataColumn

        gdtbSyohn_H.Clear()

        PK(0) = gdtbSyohn_H.Columns.Add("TENPO", GetType(System.Int32))
        gdtbSyohn_H.Columns("TENPO").DefaultValue = 0

        PK(1) = gdtbSyohn_H.Columns.Add("SYOHN", GetType(System.Int64))
        gdtbSyohn_H.Columns("SYOHN").DefaultValue = 0

        gdtbSyohn_H.PrimaryKey = PK

        gdtbSyohn_H.Columns.Add("NAME", GetType(System.String))
        gdtbSyohn_H.Columns("NAME").DefaultValue = ""

        gdtbSyohn_H.Columns.Add("BUMON", GetType(System.Int32))
        gdtbSyohn_H.Columns("BUMON").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("MAKER", GetType(System.Int32))
        gdtbSyohn_H.Columns("MAKER").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("SIIRE", GetType(System.Int32))
        gdtbSyohn_H.Columns("SIIRE").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("TEIKA", GetType(System.Int32))
        gdtbSyohn_H.Columns("TEIKA").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("BUNRI", GetType(System.Int32))
        gdtbSyohn_H.Columns("BUNRI").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("TANA", GetType(System.Int32))
        gdtbSyohn_H.Columns("TANA").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("UKIN", GetType(System.Decimal))
        gdtbSyohn_H.Columns("UKIN").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("UKINS", GetType(System.Decimal))
        gdtbSyohn_H.Columns("UKINS").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("DKIN", GetType(System.Decimal))
        gdtbSyohn_H.Columns("DKIN").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("DKINS", GetType(System.Decimal))
        gdtbSyohn_H.Columns("DKINS").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("URITAX", GetType(System.Int32))
        gdtbSyohn_H.Columns("URITAX").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("SIRTAX", GetType(System.Int32))
        gdtbSyohn_H.Columns("SIRTAX").DefaultValue = 0

        gdtbSyohn_H.Columns.Add("HINBAN", GetType(System.String))
        gdtbSyohn_H.Columns("HINBAN").DefaultValue = ""
        gdtbSyohn_H.Columns.Add("COLOR", GetType(System.String))
        gdtbSyohn_H.Columns("COLOR").DefaultValue = ""
        gdtbSyohn_H.Columns.Add("SSIZE", GetType(System.String))
        gdtbSyohn_H.Columns("SSIZE").DefaultValue = ""
        gdtbSyohn_H.Columns.Add("TANI", GetType(System.Int32))
        gdtbSyohn_H.Columns("TANI").DefaultValue = 0


    End Sub

    ''' <summary>
    ''' Dispatches function keys from the range form. The progress bar and message line are reset
    ''' first, and each output branch checks conditions and extracts data before producing anything.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' The report form is created on every key press. Display, print and PDF set gintPrintType
        ' to 1, 2 or 3 before showing it.
        Dim clsFrmRptPrint As New mFrmRptPrint()

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            'ファンクションキー押下げ処理判断
            Select Case e

                Case C_F設定 '設定
                    Dim FrmMT0541_設定 As New FrmMT0541_設定

                    FrmMT0541_設定.ShowDialog()
                    FrmMT0541_設定 = Nothing

                    .CntFP.cntsubFP_Disp(1)

                Case C_F終了 ' F1
                    ' Takes the staff number from the range form so that FormClosed saves it.
                    ' Closing both forms ends the program.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                Case C_F印刷 'F5 '表示

                    '実行条件設定チェック
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    '画面上の指定された条件を元にデータを抽出する
                    If Fncデータ取得実行() Then
                        gintPrintType = 1
                        clsFrmRptPrint.ShowDialog()
                        clsFrmRptPrint.Dispose()
                    End If


                Case C_F即印刷 'F6 'プリント

                    '実行条件設定チェック
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    '画面上の指定された条件を元にデータを抽出する
                    If Fncデータ取得実行() Then
                        gintPrintType = 2
                        With gobjCommDB
                            If .FncGET_MSG(24, 24) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        gFrmプリント範囲.CntFP.Refresh()
                        clsFrmRptPrint.ShowDialog()
                        clsFrmRptPrint.Dispose()
                        With gobjCommDB
                            If .FncGET_MSG(25, 25) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    End If

                Case C_FＰＤＦ 'F7

                    '実行条件設定チェック
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    '画面上の指定された条件を元にデータを抽出する
                    If Fncデータ取得実行() Then
                        Dim intRtn As Integer

                        With gobjCommDB
                            If .FncGET_MSG(28, 28) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        'PDF出力
                        intRtn = subPDFFile_Out()

                        If intRtn = 0 Then
                            '---PDF項目書込完了
                            gintPrintType = 3
                            clsFrmRptPrint.ShowDialog()
                            clsFrmRptPrint.Dispose()
                        End If
                    Else
                        With gobjCommDB
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        End With
                        .CntFP.cntsubFP_Disp(5)
                    End If

                Case C_FＣＳＶ 'F8

                    '実行条件設定チェック
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    '画面上の指定された条件を元にデータを抽出する
                    If Fncデータ取得実行() = True Then
                        ' CSV export runs only after a non-empty extraction, so gdtbMain is sorted
                        ' and filled.
                        Call subＣＳＶ書出処理()
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Fails with message 17 while the range form reports an input error. Otherwise gintRbn1_Type
    ''' is set to 2 either way, which is the value Fncデータ取得実行 uses to extract.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        Dim blnRtn As Boolean   '戻り値

        blnRtn = True

        With gFrmプリント範囲

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnRtn = False
            Else

                If .rbn1_1.Checked = True Then
                    gintRbn1_Type = 2
                Else
                    gintRbn1_Type = 2
                End If

            End If
        End With

        Return blnRtn

    End Function

    ''' <summary>
    ''' Turns each enabled range field into a gPara基本 slot. The slots are 1 date, 3 store, 5
    ''' classification, 6 department, 7 supplier, 8 maker, 9 class, 10 product, 11 staff, 12
    ''' customer, 16 report, 26 to 29 product number, colour, size and season. A full range (From 0
    ''' and To at its maximum) sets nothing here.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            '店舗(From)
            If gudt項目Data(C_店舗).mintFlag <> 0 Then
                ' Only when the processing store is 99999 does the typed range count. Any other
                ' value pins slot 3 to that single store, whatever was typed.
                If gintIni処理店舗 = 99999 Then
                    ' Flags 10 and 11 mean selection lists: the checked codes are copied instead
                    ' of a From-To range.
                    If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                        sub店舗_範囲_To_集計()
                    Else
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            ' ToTxtFlag 1 uses From..To. Otherwise From is used twice, so From 10
                            ' To 20 gives 10..20 or 10..10.
                            If gudt項目Data(C_店舗).mintToTxtFlag = 1 Then
                                .gPara基本(3).blnWhereFlag = True
                                .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                                .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                            Else
                                .gPara基本(3).blnWhereFlag = True
                                .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                                .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗From.Text)
                            End If
                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If


            If gudt項目Data(C_年月日).mintFlag = 1 Then
                If CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")) = 0 And CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")) >= 99999999 Then
                Else
                    .gPara基本(1).blnWhereFlag = True
                    If gudt項目Data(C_年月日).mintToTxtFlag = 1 Then
                        .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", ""))
                        .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", ""))
                    Else
                        .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", ""))
                        .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", ""))
                    End If

                End If
            End If
            '分類Form
            If gudt項目Data(C_分類).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(C_分類).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If

                End If
            End If

            '部門(From)
            If gudt項目Data(C_部門).mintFlag <> 0 Then
                If gudt項目Data(C_部門).mintFlag = 10 Or gudt項目Data(C_部門).mintFlag = 11 Then
                    sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(C_部門).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If

                    End If
                End If
            End If

            If gudt項目Data(C_仕入先).mintFlag <> 0 Then
                If gudt項目Data(C_仕入先).mintFlag = 10 Or gudt項目Data(C_仕入先).mintFlag = 11 Then
                    sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(C_仕入先).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If

                    End If
                End If
            End If

            If gudt項目Data(C_メーカー).mintFlag <> 0 Then
                If gudt項目Data(C_メーカー).mintFlag = 10 Or gudt項目Data(C_メーカー).mintFlag = 11 Then
                    subメーカー_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(C_メーカー).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If
                End If
            End If

            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(C_クラス).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If

                End If
            End If

            If gudt項目Data(C_商品).mintFlag <> 0 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(C_商品).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If

            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(C_担当者).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If
            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(C_得意先).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If


            If gudt項目Data(C_レポート).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(16).blnWhereFlag = True
                    If gudt項目Data(C_レポート).mintToTxtFlag = 1 Then
                        .gPara基本(16).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(16).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                    Else
                        .gPara基本(16).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(16).lngTo = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(C_品番).mintFlag = 1 Then
                ' Product numbers are compared as text. A blank From with a To of fifteen "z"
                ' characters counts as the full range, and the bounds go to the string fields
                ' rather than lngFrom and lngTo.
                If gFrmプリント範囲.txt品番From.Text.Trim = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(C_品番).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If

            If gudt項目Data(C_カラー).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(C_カラー).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(C_サイズ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(C_サイズ).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If

            End If
            If gudt項目Data(C_季節).mintFlag <> 0 Then
                If gudt項目Data(C_季節).mintFlag = 10 Or gudt項目Data(C_季節).mintFlag = 11 Then
                    sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(C_季節).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the store codes that are ticked in the store selection into a compact array on the
    ''' aggregate form. Selections T, F, T with codes 1, 2, 3 give {1, 3} and a max of 2.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim intLoop_cnt As Integer
        Dim intCnt As Integer
        Dim intsel As Integer = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細

            intCnt = -1
            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 leaves an empty array, so no ticks gives zero entries and a max of 0.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            'テーブルにデータをセットする
            For intLoop_cnt = 0 To intsel - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLoop_cnt).blnTSEL = True Then
                    intCnt += 1
                    .mintTENPO_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtTENPO_SET(intCnt)
                    .mudtTENPO_SET(intCnt) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLoop_cnt).intCd

                End If
            Next intLoop_cnt

        End With
    End Sub

    ''' <summary>
    ''' Same compaction as for stores, using the department selection and slot 6.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        Dim intLoop_cnt As Integer
        Dim intCnt As Integer
        Dim intsel As Integer = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            intCnt = -1
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            'テーブルにデータをセットする
            For intLoop_cnt = 0 To intsel - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intLoop_cnt).blnBSEL = True Then
                    intCnt += 1
                    .mintBUMON_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtBUMON_SET(intCnt)
                    .mudtBUMON_SET(intCnt) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intLoop_cnt).intCd

                End If
            Next intLoop_cnt
        End With
    End Sub
    ''' <summary>
    ''' Same compaction, using the supplier selection's blnSEL flags and slot 7.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim intLoop_cnt As Integer
        Dim intCnt As Integer
        Dim intsel As Integer = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max
        With gFrm集計明細

            intCnt = -1
            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            'テーブルにデータをセットする
            For intLoop_cnt = 0 To intsel - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLoop_cnt).blnSEL = True Then
                    intCnt += 1
                    .mintSIIRE_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtSIIRE_SET(intCnt)
                    .mudtSIIRE_SET(intCnt) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLoop_cnt).intCd

                End If
            Next intLoop_cnt
        End With
    End Sub
    ''' <summary>
    ''' Same compaction, using the maker selection and slot 8.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()
        Dim intLoop_cnt As Integer
        Dim intCnt As Integer
        Dim intsel As Integer = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
        With gFrm集計明細

            intCnt = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            'テーブルにデータをセットする
            For intLoop_cnt = 0 To intsel - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoop_cnt).blnSEL = True Then
                    intCnt += 1
                    .mintMAKER_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtMAKER_SET(intCnt)
                    .mudtMAKER_SET(intCnt) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoop_cnt).intCd

                End If
            Next intLoop_cnt
        End With
    End Sub
    ''' <summary>
    ''' Same compaction, using the season selection and slot 29.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intLoop_cnt As Integer
        Dim intCnt As Integer
        Dim intsel As Integer = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        With gFrm集計明細

            intCnt = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            'テーブルにデータをセットする
            For intLoop_cnt = 0 To intsel - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoop_cnt).blnSEL = True Then
                    intCnt += 1
                    .mintKISETU_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtKISETU_SET(intCnt)
                    .mudtKISETU_SET(intCnt) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoop_cnt).intCd

                End If
            Next intLoop_cnt
        End With
    End Sub
    ''' <summary>
    ''' Reuses the common save-dialog routine with a PDF title, folder, name and filter. It returns
    ''' the dialog status, and only 0 lets the caller go on to the report form.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        '----- 変数定義 -----
        Dim intMSG As Integer      '処理フラグ

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"

        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        'CSVﾌｧｲﾙ作成
        intMSG = gobjCommDB.mintCSV_Write_Status

        Select Case intMSG

            Case 0  '-- CSVﾌｧｲﾙ作成完了
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1  '-- CSVﾌｧｲﾙ作成不可
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2  '-- CSVﾌｧｲﾙ重複使用
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                '-- CSVﾌｧｲﾙ作成ｷｬﾝｾﾙ
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End Select


        Return intMSG
    End Function

    ''' <summary>
    ''' Extracts data for the entered conditions into gdtbMain, sorted by store, department and
    ''' product. It returns False when the extraction fails or finds no rows, and callers then
    ''' produce no output.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean
        Dim datData As Long     '開始日付

        Dim intTENPO_Sta As Integer
        Dim intTENPO_End As Integer
        Dim intBUNRUI_Sta As Integer
        Dim intBUNRUI_End As Integer
        Dim intBUMON_Sta As Integer
        Dim intBUMON_End As Integer
        Dim intSIIRE_Sta As Integer
        Dim intSIIRE_End As Integer
        Dim intMAKER_Sta As Integer
        Dim intMAKER_End As Integer
        Dim intKISETU_Sta As Integer
        Dim intKISETU_End As Integer
        Dim lngSYOHIN_Sta As Long = 0
        Dim lngSYOHIN_End As Long = 0

        Dim intCHIIKI_Sta As Integer
        Dim intCHIIKI_End As Integer

        Dim dt集計 As DataTable
        Dim dv集計 As DataView
        Dim dr集計 As DataRowView

        Dim SortString As String = " TENPO , BUMON , SYOHN "


        Fncデータ取得実行 = True

        ' Defaults are full ranges. They are replaced only for slots that sub集計明細_共通項目作成 marked
        ' with a Where flag.
        intTENPO_Sta = 0
        intTENPO_End = 99999

        intBUNRUI_Sta = 0
        intBUNRUI_End = 9999

        intBUMON_Sta = 0
        intBUMON_End = 9999

        intSIIRE_Sta = 0
        intSIIRE_End = 999999

        intMAKER_Sta = 0
        intMAKER_End = 999999999

        intKISETU_Sta = 0
        intKISETU_End = 99999999

        lngSYOHIN_Sta = 0
        lngSYOHIN_End = 9999999999999

        intCHIIKI_Sta = 0
        intCHIIKI_End = 99999999

        'データ抽出中メッセージ表示
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        '5%
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 4
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        gFrmプリント範囲.CntFP.Refresh()

        mdecRec_Cnt = 0
        ' Clears earlier results so that each key press starts from an empty table.
        gdtbMain.Clear()

        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        datData = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 1
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        ' gintRbn1_Type, set by fnc実行条件チェック, selects this extraction. With any other value the
        ' table stays empty and the no-data path runs.
        If gintRbn1_Type = 2 Then
            gdtbSyohn.Clear()
            With gFrm集計明細
                ' Parameters are reset before being rebuilt, so conditions from an earlier run do
                ' not carry over.
                Call .subPara_new()
                Call sub集計明細_共通項目作成()

                If .gPara基本(1).blnWhereFlag = True Then
                    intCHIIKI_Sta = CInt(.gPara基本(1).lngFrom)
                    intCHIIKI_End = CInt(.gPara基本(1).lngTo)
                End If
                If .gPara基本(3).blnWhereFlag = True Then
                    intTENPO_Sta = CInt(.gPara基本(3).lngFrom)
                    intTENPO_End = CInt(.gPara基本(3).lngTo)
                End If
                If .gPara基本(5).blnWhereFlag = True Then
                    intBUNRUI_Sta = CInt(.gPara基本(5).lngFrom)
                    intBUNRUI_End = CInt(.gPara基本(5).lngTo)
                End If
                If .gPara基本(6).blnWhereFlag = True Then
                    intBUMON_Sta = CInt(.gPara基本(6).lngFrom)
                    intBUMON_End = CInt(.gPara基本(6).lngTo)
                End If
                If .gPara基本(7).blnWhereFlag = True Then
                    intSIIRE_Sta = CInt(.gPara基本(7).lngFrom)
                    intSIIRE_End = CInt(.gPara基本(7).lngTo)
                End If
                If .gPara基本(8).blnWhereFlag = True Then
                    intMAKER_Sta = CInt(.gPara基本(8).lngFrom)
                    intMAKER_End = CInt(.gPara基本(8).lngTo)
                End If
                ' The season bounds are taken from slot 16.
                If .gPara基本(16).blnWhereFlag = True Then
                    intKISETU_Sta = CInt(.gPara基本(16).lngFrom)
                    intKISETU_End = CInt(.gPara基本(16).lngTo)
                End If

                If .gPara基本(10).blnWhereFlag = True Then
                    lngSYOHIN_Sta = .gPara基本(10).lngFrom
                    lngSYOHIN_End = .gPara基本(10).lngTo
                End If
                gobjSyohn.mintKaisya = gintIni会社


                ' Fills gdtbSyohn for all the bounds. Its result becomes this function's result,
                ' and rows are merged into gdtbMain only on success.
                Fncデータ取得実行 = Fnc棚卸記入表A(gdtbSyohn, intTENPO_Sta, intTENPO_End, intBUNRUI_Sta, intBUNRUI_End, intBUMON_Sta, intBUMON_End, intSIIRE_Sta, intSIIRE_End, intMAKER_Sta, intMAKER_End, intKISETU_Sta, intKISETU_End, lngSYOHIN_Sta, lngSYOHIN_End, intCHIIKI_Sta, intCHIIKI_End)

            End With
            If Fncデータ取得実行 = True Then
                Call subdtbData_To_dtbMain_Syori(0)
            End If

        End If

        If Fncデータ取得実行 = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            ' Sorts by importing the view's rows, in TENPO, BUMON, SYOHN order, into a clone. The
            ' clone keeps the schema and key, and gdtbMain then points at the sorted copy.
            dv集計 = gdtbMain.DefaultView
            dt集計 = gdtbMain.Clone
            dv集計.Sort = SortString
            For Each dr集計 In dv集計
                dt集計.ImportRow(dr集計.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = dt集計
        End If

        If Fncデータ取得実行 = True Then
            mdecRec_Cnt = gdtbMain.Rows.Count
            ' An empty result shows the no-data message and returns False, so no dialog or file is
            ' produced.
            If mdecRec_Cnt = 0 Then
                Call SubNo_Data()
                Fncデータ取得実行 = False
            Else
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If

        End If

        ' The message line is cleared on every return path.
        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()
    End Function

    ''' <summary>
    ''' Runs the MT0223 routine of clsTANAKAN_SUB against gdtbSyohn for this company, store and
    ''' terminal. It returns False only when that routine fails.
    ''' </summary>
    Private Function FncTANAKAN_SUB_Syori() As Boolean


        FncTANAKAN_SUB_Syori = True
        Dim clsT As New clsTANAKAN_SUB.mclsTANAKAN_SUB
        With clsT
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末

            If .FncTANAKAN_SET_MT0223_Go(gdtbSyohn) = True Then


            Else

                FncTANAKAN_SUB_Syori = False
            End If

        End With

    End Function


    ''' <summary>
    ''' Shows message 15, then moves focus to store From when that box is enabled and to the date
    ''' otherwise, and resets the progress bar. Nothing happens when the message cannot be read.
    ''' </summary>
    Private Sub SubNo_Data()

        '対象データなし・
        With gobjCommDB
            If .FncGET_MSG(15, 15) = True Then
                MsgBox(.mstrMsg_1)
                If gFrmプリント範囲.txt店舗From.Enabled = True Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            End If
        End With

    End Sub

End Class
