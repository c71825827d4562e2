''' <summary>
''' Holds the shared state of program MT0541. This includes the settings fields (the gintIni and
''' gstrIni group), the master-access objects, the working DataTables and the numeric constants that
''' index the print-range form's arrays. Code-to-name lookups are passed on to the shared gFrmプリント範囲
''' instance, while product lookups drive the single shared gobjSyohn object. SubSNAME_Get must run
''' before FncSname_NM_Get, because it builds the keyed table that the lookup searches. Fnc棚卸記入表A
''' builds an Oracle SELECT over SYOHN outer-joined to BUMON from range arguments and loads the
''' result into the caller's DataTable through the shared mcnnMate connection.
''' </summary>
Module ModMT0541_Main

    Public gstrName As String = "NNS_MATE"
    Public gstrVER As String = ""
    ''' <summary>
    ''' Program ID that Fnc棚卸記入表A writes to the error log, together with the failing SQL text, when
    ''' its query throws.
    ''' </summary>
    Public gstrPGMID As String = "MT0541"
    ''' <summary>
    ''' When this is 1, Fnc棚卸記入表A ignores the store range it is given and reads only product rows
    ''' whose TENPO is 0.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer        '商品マスタの店舗移動無
    '共通定数　ここから
    '処理タイプ
    Public gint処理タイプ As Integer
    ''' <summary>
    ''' Keeps one product record's fields together in a single value; gItemData holds the one shared
    ''' instance declared in this module.
    ''' </summary>
    Public Structure UriData
        Public intTenpo As Integer
        Public lngJan As Long
        Public intBumon As Integer
        Public intMaker As Integer
        Public intTana As Integer
        Public strName As String
        Public decUkin As Decimal
        Public decUkins As Decimal
        Public decDkin As Decimal
        Public decDkins As Decimal
        Public intURITAX As Integer
        Public intSIRTAX As Integer
        Public strHinban As String
        Public strColor As String
        Public strSsize As String
        Public intTANI As Integer
        Public decZAIKO As Decimal
    End Structure

    ''' <summary>
    ''' Holds thirty header captions per set. gudt帳票ヘッダー項目Data is declared with upper bound 4,
    ''' giving five sets, which is enough for the indices 1 to 4 used by C_ヘッダー1 to C_ヘッダー4.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    Public Structure FromToData
        Public strName As String
        Public strFrom As String
        Public strTo As String
        Public intToFlag As Integer
    End Structure
    Public mblnFromTo As Boolean
    ''' <summary>
    ''' Shared Oracle connection on which Fnc棚卸記入表A runs its query. It must already be open;
    ''' otherwise ExecuteReader throws, and the function logs the error and returns False.
    ''' </summary>
    Public mcnnMate As New OracleClient.OracleConnection
    Public gobjCommDB As New clsCommDB.mclsCommDB

    ''' <summary>
    ''' Master-access objects shared by the whole program. gobjSyohn keeps the key and results of
    ''' the latest product lookup, so fncSyohn_Nm_Get and fncSyohn_Get overwrite each other's
    ''' settings on it.
    ''' </summary>
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBunri As New clsBUNRI.mclsBUNRI
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjSyohn_h As New clsSYOHN_H.mclsSYOHN_H
    Public gobjSNAME As New clsSNAME.mclsSNAME
    Public gobjTAXMF As New clsTAXMF.mclsTAXMF

    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj日付管理 As New cls共通.mCls日付管理

    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET

    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細

    ''' <summary>
    ''' Print-range form instance that the module's name-lookup functions forward to; its nested
    ''' structure types define the element types of the arrays below.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲

    ''' <summary>
    ''' VB array bounds are inclusive, so (5) gives six elements, indices 0 to 5; the same rule
    ''' holds for every array declared in this module.
    ''' </summary>
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目

    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    'ここまで
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    ''' <summary>
    ''' Upper bound 23 equals the largest item constant, C_年月日４, so every item constant from 1 to 23
    ''' can index this array directly. No item constant is 0.
    ''' </summary>
    Public gudt項目Data(23) As Frmプリント範囲.mFrmプリント範囲.項目

    ''' <summary>
    ''' Function-key numbers. The values 2, 4, 9 to 11 and 14 to 16 have no constant here.
    ''' </summary>
    Public Const C_F終了 As Integer = 1                         'ファンクションキー用定数
    Public Const C_F中止 As Integer = 3                         'ファンクションキー用定数
    Public Const C_F印刷 As Integer = 5                         'ファンクションキー用定数
    Public Const C_F即印刷 As Integer = 6                       'ファンクションキー用定数
    Public Const C_FＰＤＦ As Integer = 7                       'ファンクションキー用定数
    Public Const C_FＣＳＶ As Integer = 8        'ファンクションキー用定数
    Public Const C_F実行 As Integer = 12                        'ファンクションキー用定数
    Public Const C_F担当 As Integer = 13                        'ファンクションキー用定数
    Public Const C_F設定 As Integer = 17                        'ファンクションキー用定数

    ''' <summary>
    ''' Item numbers 1 to 23 run without gaps. C_担当者変更 = 91 lies outside that run and has no From/To
    ''' pair below.
    ''' </summary>
    Public Const C_店舗 As Integer = 1                               '項目定数
    Public Const C_年月 As Integer = 2                               '項目定数
    Public Const C_日付 As Integer = 3                               '項目定数
    Public Const C_大分 As Integer = 4                               '項目定数
    Public Const C_分類 As Integer = 5                               '項目定数
    Public Const C_部門 As Integer = 6                               '項目定数
    Public Const C_仕入先 As Integer = 7                             '項目定数
    Public Const C_メーカー As Integer = 8                           '項目定数
    Public Const C_商品 As Integer = 9                               '項目定数
    Public Const C_得意先 As Integer = 10                            '項目定数
    Public Const C_担当者 As Integer = 11                            '項目定数
    Public Const C_担当者変更 As Integer = 91
    Public Const C_クラス As Integer = 12                            '項目定数
    Public Const C_委託 As Integer = 13                              '項目定数
    Public Const C_レポート As Integer = 14                          '項目定数
    Public Const C_レジ As Integer = 15                              '項目定数
    Public Const C_品番 As Integer = 16                              '項目定数
    Public Const C_カラー As Integer = 17                            '項目定数
    Public Const C_サイズ As Integer = 18                            '項目定数
    Public Const C_季節 As Integer = 19                              '項目定数
    Public Const C_年月日 As Integer = 20                            '項目定数
    Public Const C_年月日２ As Integer = 21                          '項目定数
    Public Const C_年月日３ As Integer = 22                          '項目定数
    Public Const C_年月日４ As Integer = 23                          '項目定数
    'FROM項目定数
    Public Const C_店舗F As Integer = 1                               'F項目定数
    Public Const C_年月F As Integer = 3                               'F項目定数
    Public Const C_日付F As Integer = 5                               'F項目定数
    Public Const C_大分F As Integer = 7                               'F項目定数
    Public Const C_分類F As Integer = 9                               'F項目定数
    Public Const C_部門F As Integer = 11                               'F項目定数
    Public Const C_仕入先F As Integer = 13                             'F項目定数
    Public Const C_メーカーF As Integer = 15                           'F項目定数
    Public Const C_商品F As Integer = 17                               'F項目定数
    Public Const C_得意先F As Integer = 19                            'F項目定数
    Public Const C_担当者F As Integer = 21                            'F項目定数
    Public Const C_クラスF As Integer = 23                            'F項目定数
    Public Const C_委託F As Integer = 25                              'F項目定数
    Public Const C_レポートF As Integer = 27                          'F項目定数
    Public Const C_レジF As Integer = 29                              'F項目定数
    Public Const C_品番F As Integer = 31                              'F項目定数
    Public Const C_カラーF As Integer = 33                            'F項目定数
    Public Const C_サイズF As Integer = 35                            'F項目定数
    Public Const C_季節F As Integer = 37                              'F項目定数
    Public Const C_年月日F As Integer = 39                            'F項目定数
    Public Const C_年月日２F As Integer = 41                          'F項目定数
    Public Const C_年月日３F As Integer = 43                          'F項目定数
    Public Const C_年月日４F As Integer = 45                          'F項目定数

    'TO項目定数
    Public Const C_店舗T As Integer = 2                               'T項目定数
    Public Const C_年月T As Integer = 4                               'T項目定数
    Public Const C_日付T As Integer = 6                               'T項目定数
    Public Const C_大分T As Integer = 8                               'T項目定数
    Public Const C_分類T As Integer = 10                               'T項目定数
    Public Const C_部門T As Integer = 12                               'T項目定数
    Public Const C_仕入先T As Integer = 14                             'T項目定数
    Public Const C_メーカーT As Integer = 16                           'T項目定数
    Public Const C_商品T As Integer = 18                               'T項目定数
    Public Const C_得意先T As Integer = 20                            'T項目定数
    Public Const C_担当者T As Integer = 22                            'T項目定数
    Public Const C_クラスT As Integer = 24                            'T項目定数
    Public Const C_委託T As Integer = 26                              'T項目定数
    Public Const C_レポートT As Integer = 28                          'T項目定数
    Public Const C_レジT As Integer = 30                              'T項目定数
    Public Const C_品番T As Integer = 32                              'T項目定数
    Public Const C_カラーT As Integer = 34                            'T項目定数
    Public Const C_サイズT As Integer = 36                            'T項目定数
    Public Const C_季節T As Integer = 38                              'T項目定数
    Public Const C_年月日T As Integer = 40                            'T項目定数
    Public Const C_年月日２T As Integer = 42                          'T項目定数
    Public Const C_年月日３T As Integer = 44                          'T項目定数
    Public Const C_年月日４T As Integer = 46                          'T項目定数

    Public Const C_チェック1 As Integer = 1                               'ラジオ定数
    Public Const C_チェック2 As Integer = 2                               'ラジオ定数

    Public Const C_ラジオ1 As Integer = 1                               'ラジオ定数
    Public Const C_ラジオ2 As Integer = 2                               'ラジオ定数
    Public Const C_ラジオ3 As Integer = 3                             'ラジオ定数

    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4

    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1


    Public gstrAPL_PATH As String           '環境ファイルDSNの場所
    Public gdtbMain As New DataTable     '集計データ格納用
    Public gdtbSyohn_H As New DataTable  '自社商品マスタ取得用(ヘッダー)
    Public gdtbTenpoTotal As New DataTable  '店舗毎集計データ格納用
    ''' <summary>
    ''' SubSNAME_Get rebuilds this table with CD as its primary key, and FncSname_NM_Get searches it
    ''' by that key.
    ''' </summary>
    Public gdtbSNAME As New DataTable 'システムマスタ名称取込用

    Public gintSTART_Date As Integer        '開始日付
    Public gintSTART_Time As Integer        '開始時刻
    'ini値用
    Public gintIni会社 As Integer           '会社CODE
    Public gintIni店舗 As Integer           '店舗CODE
    Public gstrIni名称 As String
    Public gintIni端末 As Integer           '端末CODE
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long           '担当者CODE
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniMATE As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
    Public gint期首 As Integer              '期首
    Public gint締日 As Integer

    Public gintPrintType As Integer

    Public gdecTax As Decimal                   '消費税
    Public gdecTaxN As Decimal                  '旧消費税
    Public gintHasuu As Integer                 '端数処理
    ''' <summary>
    ''' These arrays use the summary-detail form's structure types; bounds 20, 12, 50 and 5 give 21,
    ''' 13, 51 and 6 elements.
    ''' </summary>
    Public gPara基本明細(20) As Frm集計明細.mFrm集計明細.基本項目
    Public gpara明細明細(12) As Frm集計明細.mFrm集計明細.明細項目
    Public gpara取得明細(50) As Frm集計明細.mFrm集計明細.取得項目
    Public gparaソート明細(5) As Frm集計明細.mFrm集計明細.ソート項目
    ''' <summary>
    ''' Parallel arrays of 17 elements each, indices 0 to 16, holding a count and a flag for the
    ''' same index.
    ''' </summary>
    Public gintZone_Count(16) As Integer
    Public gblnZone_Flag(16) As Boolean
    Public gblnItemTenpo As Boolean             '指定店舗有:true,無:false
    Public gblnAllTenpo As Boolean              '全店表示有:true,無:false

    'F9ためのパス・ファイル取得
    Public gstrWork_File As String
    Public gstrTS_File As String

    Public gItemData As UriData

    Public gdecTS_Kosu As Decimal
    Public gdecTS_Dkei As Decimal
    Public gdecTS_Ukei As Decimal

    Public gdecTU_Kosu As Decimal
    Public gdecTU_Dkei As Decimal
    Public gdecTU_URkei As Decimal

    Public gdecTZ_Kosu As Decimal
    Public gdecTZ_Dkei As Decimal
    Public gdecTZ_Ukei As Decimal

    Public gdecTA_kin As Decimal
    Public gdecTA_ritu As Decimal
    Public gintRank_A As Integer
    Public gintRank_B As Integer
    Public gdecUkeiT As Decimal
    Public gdecSoriT As Decimal
    Public gintNowWeek_S As Integer
    Public gintNowWeek_E As Integer
    Public gblnNowWeek As Boolean

    Public gdtbTenpo As New DataTable
    Public gdtbDbnri As New DataTable
    Public gdtbBunri As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSyohn As New DataTable
    Public gdtbKmf As New DataTable
    Public gdtbClass As New DataTable
    Public gintTANI As Integer
    Public gdtbTaxmf As New DataTable
    Public gstrTENPO As String
    Public gstrNameT As String
    Public gstrNameY As String
    Public gstrKISETU As String
    Public GstrSSDate As String

    ''' <summary>
    ''' Seven elements each, indices 0 to 6.
    ''' </summary>
    Public gdecUkeiS(6) As Decimal
    Public gdecSoriS(6) As Decimal

    ''' <summary>
    ''' Colors grouped by output mode (表示, 即印字, PDF, CSV). The F set uses strong channel values,
    ''' while the B set mixes 190 and 255 for paler shades of the same hues.
    ''' </summary>
    Public gcolF表示 As System.Drawing.Color = System.Drawing.Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 130, 255)
    Public gcolB表示 As System.Drawing.Color = System.Drawing.Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As System.Drawing.Color = System.Drawing.Color.FromArgb(190, 255, 255)

    Public gcntFP As New cntFkeyPanel.cntFkeyPanel  'ファンクションキー用
    Public gobjJAN As New cls共通.mClsＪＡＮ管理
    Public gobjTax As New cls共通.mclsTAX

    Public g日付管理 As New cls共通.mCls日付管理

    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String
    Public gHandle As System.IntPtr

    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbnFlag4 As Integer
    Public gintRbnFlag5 As Integer
    Public gintRbnFlag6 As Integer
    Public gintRbnFlag7 As Integer
    Public gintRbnFlag8 As Integer

    Public gblnChk1_1 As Boolean
    Public gblnChk1_2 As Boolean
    Public gblnChk1_3 As Boolean
    Public gblnChk1_4 As Boolean
    Public gblnChk1_5 As Boolean
    Public gblnChk1_6 As Boolean
    Public gblnChk1_7 As Boolean
    Public gblnChk1_8 As Boolean

    Public gHeaderTitle As String
    Public gintZaiko_Min As Integer
    Public gintZaiko_Max As Integer


    ''' <summary>
    ''' Forwards to the shared print-range form, so the name comes from that form's own lookup. The
    ''' empty string set first is always replaced by the form's return value; if the form call
    ''' throws, the exception propagates to the caller.
    ''' </summary>
    Public Function fncTenpo_Nm_Get(ByVal intCd As Integer) As String

        fncTenpo_Nm_Get = ""

        With gFrmプリント範囲
            fncTenpo_Nm_Get = .fncTenpo_Nm_Get(intCd)
        End With

    End Function
    ''' <summary>
    ''' Same forwarding pattern as fncTenpo_Nm_Get, using the form's Bunri lookup.
    ''' </summary>
    Public Function fncBunri_Nm_Get(ByVal intCd As Integer) As String

        fncBunri_Nm_Get = ""

        With gFrmプリント範囲
            fncBunri_Nm_Get = .fncBunri_Nm_Get(intCd)
        End With

    End Function
    ''' <summary>
    ''' Same forwarding pattern as fncTenpo_Nm_Get, using the form's Bumon lookup.
    ''' </summary>
    Public Function fncBumon_Nm_Get(ByVal intCd As Integer) As String

        fncBumon_Nm_Get = ""

        With gFrmプリント範囲
            fncBumon_Nm_Get = .fncBumon_Nm_Get(intCd)
        End With

    End Function
    ''' <summary>
    ''' Same forwarding pattern as fncTenpo_Nm_Get, using the form's Siire lookup.
    ''' </summary>
    Public Function fncSiire_Nm_Get(ByVal intCd As Integer) As String

        fncSiire_Nm_Get = ""
        With gFrmプリント範囲
            fncSiire_Nm_Get = .fncSiire_Nm_Get(intCd)
        End With

    End Function
    Public Function fncMaker_Nm_Get(ByVal intCd As Integer) As String

        fncMaker_Nm_Get = ""
        With gFrmプリント範囲
            ' VB resolves member names without regard to case, so the lowercase spelling here
            ' still binds to the form's method.
            fncMaker_Nm_Get = .fncmaker_Nm_Get(intCd)
        End With

    End Function
    ''' <summary>
    ''' Writes the company from gintIni会社, the given store and the product code onto the shared
    ''' gobjSyohn, runs fncSyohn_Check, then returns mstrSyohn_Name. The name is read whatever the
    ''' check returns, so the result is whatever that field holds after the call.
    ''' </summary>
    Public Function fncSyohn_Nm_Get(ByVal intTenpo As Integer, ByVal lngCD As Long) As String

        fncSyohn_Nm_Get = ""
        With gobjSyohn
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = lngCD
            .fncSyohn_Check()

            fncSyohn_Nm_Get = .mstrSyohn_Name
        End With
    End Function
    Public Function fncSyohn_Get(ByVal intTenpo As Integer, ByVal lngCD As Long) As Boolean

        With gobjSyohn
            ' Clears every product slot first, so no key or data from an earlier lookup remains.
            ' Only slot 0 is then keyed, and the Boolean from fnc商品_get is returned unchanged.
            .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTenpo
            .mudtSYOHN(0).mlngCD = lngCD
            fncSyohn_Get = .fnc商品_get()
        End With

    End Function
    Public Sub SubSNAME_Get()

        ' Reset drops rows, columns and the primary key. The schema is therefore rebuilt on each
        ' call, and repeated calls do not fail on duplicate column names.
        gdtbSNAME.Reset()
        Dim arPKey(0) As DataColumn
        arPKey(0) = gdtbSNAME.Columns.Add("CD", GetType(Integer))
        gdtbSNAME.Columns("CD").DefaultValue = 0
        ' The primary key on CD lets FncSname_NM_Get use Rows.Find, and it also allows each CD
        ' value to appear only once in the table.
        gdtbSNAME.PrimaryKey = arPKey
        gdtbSNAME.Columns.Add("NM", GetType(String))
        gdtbSNAME.Columns("NM").DefaultValue = ""

        With gobjSNAME
            .mintKaisya = gintIni会社    '会社CODE
            .mintMain = 18   '店舗の名称を取得
            ' The table is filled after its schema and key exist, so the loaded rows are
            ' searchable by CD straight away.
            .fncSNAME_DataTable_Get_NM(gdtbSNAME)
        End With

    End Sub
    ''' <summary>
    ''' システムマスタより名称を取り出しリターンする
    ''' </summary>
    ''' <param name="intCD">システムマスタコード</param>
    ''' <returns>システムマスタコードに紐ずく名称</returns>
    ''' <remarks>担当者取り消し日付による制御なし</remarks>
    ''' <history>
    ''' 2007/01/25 作成
    ''' </history>
    Public Function FncSname_NM_Get(ByVal intCD As Integer) As String
        Dim dr As DataRow
        Dim prmKeys(0) As Object

        FncSname_NM_Get = ""
        ' Find takes the key values in primary-key order; with CD as the only key, the array has
        ' one element.
        prmKeys(0) = intCD

        dr = gdtbSNAME.Rows.Find(prmKeys)
        ' When no row has this CD, the initial empty result is returned. SubSNAME_Get must have
        ' run first, because Find on a table without a primary key throws instead of returning
        ' Nothing.
        If dr Is Nothing Then
        Else
            FncSname_NM_Get = dr("NM")
        End If
    End Function
    ''' <summary>
    ''' Builds a SELECT over SYOHN rows of the current company with DELDATE 0, outer-joined to
    ''' BUMON. It narrows the rows by store, BUMON.GRUP, department and SETDATE ranges, then loads
    ''' them into dtbTable. Returns True on success, or False after logging the SQL when the query
    ''' throws.
    ''' </summary>
    Public Function Fnc棚卸記入表A( _
                                    ByRef dtbTable As DataTable, _
                                  ByVal intTENPO_S As Integer, _
                                  ByVal intTENPO_E As Integer, _
                                  ByVal intBUNRI_S As Integer, _
                                  ByVal intBUNRI_E As Integer, _
                                  ByVal intBUMON_S As Integer, _
                                  ByVal intBUMON_E As Integer, _
                                  ByVal intSIIRE_S As Integer, _
                                  ByVal intSIIRE_E As Integer, _
                                  ByVal intMAKER_S As Integer, _
                                  ByVal intMAKER_E As Integer, _
                                  ByVal intTANA_S As Integer, _
                                  ByVal intTANA_E As Integer, _
                                  ByVal lngSYOHN_S As Long, _
                                  ByVal lngSYOHN_E As Long, _
                                  ByVal intDATE_S As Integer, _
                                  ByVal intDATE_E As Integer _
                  ) As Boolean

        Dim objAdapter As OracleClient.OracleDataReader
        Dim objCmd As New OracleClient.OracleCommand
        Dim strSql As String

        '取得したデータをLoadするのがDataTable

        '取得データをDataTableにSET

        strSql = ""
        ' The result starts as True; only the Catch path turns it to False.
        Fnc棚卸記入表A = True
        strSql = strSql & " SELECT "

        ' NVL replaces nulls with 0 or a single space, so the loaded columns hold those values
        ' instead of DBNull.
        strSql = strSql & "   NVL(A.TENPO  ,0 )  AS TENPO "
        strSql = strSql & "  ,NVL(A.CD     ,0 )  AS SYOHN "
        strSql = strSql & "  ,NVL(A.NM     ,' ') AS NAME "
        strSql = strSql & "  ,NVL(A.BUMON  ,0 )  AS BUMON "
        strSql = strSql & "  ,NVL(A.UKIN   ,0 )  AS UKIN "
        strSql = strSql & "  ,NVL(A.UKINS  ,0 )  AS UKINS "
        strSql = strSql & "  ,NVL(A.DKIN   ,0 )  AS DKIN "
        strSql = strSql & "  ,NVL(A.DKINS  ,0 )  AS DKINS "
        strSql = strSql & "  ,NVL(A.URITAX ,0 )  AS URITAX "
        strSql = strSql & "  ,NVL(A.SIRTAX ,0 )  AS SIRTAX "
        strSql = strSql & "  ,NVL(A.HINBAN  ,' ') AS HINBAN "
        strSql = strSql & "  ,NVL(A.COLOR   ,' ') AS COLOR "
        strSql = strSql & "  ,NVL(A.SSIZE   ,' ') AS SSIZE "


        ' The (+) marks make BUMON an Oracle outer join, so products with no matching BUMON row
        ' stay in the result with null B columns. Once a GRUP condition is added, those rows drop
        ' out, because a null GRUP fails both = and BETWEEN.
        strSql = strSql & " FROM SYOHN A , BUMON B  "
        strSql = strSql & "  WHERE A.KAISYA  = " & gintIni会社
        strSql = strSql & "    AND A.DELDATE = 0 "
        strSql = strSql & "    AND A.KAISYA  = B.KAISYA(+)"
        strSql = strSql & "    AND A.BUMON   = B.CD(+)"

        ' The lock check comes first. Each range then takes the same three-way choice: the full
        ' span adds no condition, equal ends add =, and anything else adds BETWEEN. For example, 0
        ' to 99999 reads every store, 5 to 5 adds A.TENPO = 5, 3 to 7 adds BETWEEN 3 AND 7, and 0
        ' to 500 still filters.
        If gintSyohnTenpoLock = 1 Then
            '商品マスタ店舗不可の場合は０とする
            strSql = strSql & " AND A.TENPO = 0 "
        ElseIf intTENPO_S = 0 And intTENPO_E = 99999 Then
            '全店表示の場合
        ElseIf intTENPO_S = intTENPO_E Then
            strSql = strSql & " AND A.TENPO = " & intTENPO_S
        Else
            strSql = strSql & " AND A.TENPO BETWEEN " & intTENPO_S & " AND " & intTENPO_E
        End If

        ' The full span here is 0 to 9999, not 99999. The condition tests GRUP on the joined BUMON
        ' row, not a SYOHN column.
        If intBUNRI_S = 0 And intBUNRI_E = 9999 Then
        ElseIf intBUNRI_S = intBUNRI_E Then
            strSql = strSql & " AND B.GRUP = " & intBUNRI_S
        Else
            strSql = strSql & " AND B.GRUP  BETWEEN " & intBUNRI_S & " AND " & intBUNRI_E
        End If

        If intBUMON_S = 0 And intBUMON_E = 9999 Then
        ElseIf intBUMON_S = intBUMON_E Then
            strSql = strSql & " AND A.BUMON = " & intBUMON_S
        Else
            strSql = strSql & " AND A.BUMON BETWEEN " & intBUMON_S & " AND " & intBUMON_E
        End If

        ' The full span for SETDATE is 0 to 99999999. Passing 0 and 0 does not mean "no filter":
        ' the ends are equal, so SETDATE = 0 is added. The same applies to the other ranges, where
        ' 0 to 0 adds an equality test on 0.
        If intDATE_S = 0 And intDATE_E = 99999999 Then
        ElseIf intDATE_S = intDATE_E Then
            strSql = strSql & " AND A.SETDATE = " & intDATE_S
        Else
            strSql = strSql & " AND A.SETDATE  BETWEEN " & intDATE_S & " AND " & intDATE_E
        End If

        ' Sorts by select-list position: 1 is TENPO, 4 is BUMON and 2 is SYOHN. Rows therefore
        ' group by store, then department, then product code.
        strSql = strSql & " ORDER BY 1 , 4 , 2 "

        ' Rows from an earlier call are removed before the query runs, so the table is empty if
        ' the command setup fails.
        dtbTable.Clear()
        Try
            With objCmd
                .CommandText = strSql
                .Connection = mcnnMate
            End With

            objAdapter = objCmd.ExecuteReader
            dtbTable.Clear()
            ' With OverwriteChanges, incoming rows replace the current and original values of rows
            ' with a matching primary key; otherwise they are added. The Clear just above leaves
            ' the table empty, so the result is the query rows.
            dtbTable.Load(objAdapter, LoadOption.OverwriteChanges)
            Fnc棚卸記入表A = True
        Catch ex As Exception
            ' Any failure, including a closed mcnnMate or an SQL error, is logged with the program
            ' ID and the SQL text. The exception is not rethrown, so callers must test the
            ' returned Boolean.
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSql, Nothing)

            Fnc棚卸記入表A = False
        End Try
    End Function


End Module
