''' <summary>消費税計算と月度開始日 (データベースを使わない)。</summary>
Public Class MastersCalcTests

    ' 端数処理 0 = 切捨て、1 = 四捨五入、2 = 切上げ。桁 0 = 売価、2 = 原価
    <Theory>
    <InlineData("1234", 10, 0, 0, "1357")>
    <InlineData("1234", 10, 2, 0, "1358")>
    <InlineData("1235", 10, 1, 0, "1359")>
    <InlineData("123.45", 10, 0, 2, "135.79")>
    <InlineData("123.45", 10, 1, 2, "135.80")>
    <InlineData("12.34", 8, 2, 2, "13.33")>
    Public Sub SubTAXIN_RoundsByTypeAndDecimals(ByVal strOut As String, ByVal intTax As Integer, ByVal intType As Integer,
                                                ByVal intKeta As Integer, ByVal strIn As String)
        Dim objTax As New cls共通.mclsTAX
        ' Parsed with the invariant culture so the decimal point in the InlineData strings reads
        ' the same on any locale.
        objTax.mdecTAXOutData = Decimal.Parse(strOut, Globalization.CultureInfo.InvariantCulture)
        objTax.mintTAX = intTax
        objTax.mintInType = intType
        objTax.mintInKeta = intKeta

        ' Expected values fit amount times (100 + mintTAX) / 100 cut to mintInKeta places by
        ' mintInType: 1234 at 10 gives 1357.4, so 1357 cut and 1358 up; 123.45 gives 135.795, so
        ' 135.79 or 135.80.
        objTax.subTAXIN()

        Assert.Equal(Decimal.Parse(strIn, Globalization.CultureInfo.InvariantCulture), objTax.mdecTAXInData)
    End Sub

    ' 月末締め (31 以上)、月の途中の締日、締日が月の日数を超える月
    <Theory>
    <InlineData(20261215, 31, 20261201)>
    <InlineData(20261215, 20, 20261121)>
    <InlineData(20261221, 20, 20261221)>
    <InlineData(20260315, 30, 20260301)>
    <InlineData(20260430, 30, 20260331)>
    Public Sub MintStart月日付_StartsAfterPreviousClosingDay(ByVal intDate As Integer, ByVal int締日 As Integer, ByVal intExpected As Integer)
        Dim obj日付 As New cls共通.mCls日付管理
        obj日付.mint締日 = int締日
        ' The start is the day after the previous closing day: with closing day 20 a date on the
        ' 15th starts on the 21st of the month before, and one on the 21st starts that day; with
        ' closing day 30 a month after a 28-day February starts on the 1st.
        obj日付.mintStartDate = intDate

        Assert.Equal(intExpected, obj日付.mintStart月日付)
    End Sub

End Class

''' <summary>モジュールの商品名・商品・名称の取得をスタンドイン経由で。</summary>
Public Class MastersDbTests

    ' sample.sql の店舗 1・2 の商品に、店舗 0 の行を足す
    Private Shared ReadOnly mcnn As OracleClient.OracleConnection = OpenDb(
        "INSERT INTO SYOHN VALUES (1, 0, 4901234567890, '共通チョコ', 101, 7001, 5001, 9, 180, 180, 100, 100, 1, 1, 'CH-00', 'BR', 'M', 1, 20260401, 0);")

    ' 期待値: 名前 (無ければ "") と単価 (無ければ 0)
    <Theory>
    <InlineData(0, 2, 4901234567890, "チョコレート", 200)>
    <InlineData(0, 3, 4901234567890, "", 0)>
    <InlineData(1, 2, 4901234567890, "共通チョコ", 180)>
    <InlineData(1, 1, 4901234567891, "", 0)>
    Public Sub FncSyohn_ReadsStoreOrStore0WithLock(ByVal intLock As Integer, ByVal intTenpo As Integer, ByVal lngCd As Long,
                                                  ByVal strName As String, ByVal intUkin As Integer)
        gintIni会社 = 1
        ' The module functions read through the shared gobjSyohn, so its connection and lock are
        ' set per case and the lock is reset afterwards.
        gobjSyohn.mcnnMate = mcnn
        gobjSyohn.mintSyohnTenpoLock = intLock

        ' With the lock on, store 2 gets the store-0 row and store 1 misses a code store 0 lacks;
        ' on a miss mudtSYOHN(0) holds an empty name and 0.
        Assert.Equal(strName, fncSyohn_Nm_Get(intTenpo, lngCd))
        Assert.Equal(strName <> "", fncSyohn_Get(intTenpo, lngCd))
        With gobjSyohn.mudtSYOHN(0)
            Assert.Equal(strName, .mstrNM)
            Assert.Equal(CDec(intUkin), .mdecUKIN)
        End With
        gobjSyohn.mintSyohnTenpoLock = 0
    End Sub

    <Fact>
    Public Sub FncSname_NM_Get_AfterSubSNAME_Get()
        gintIni会社 = 1
        gobjSNAME.mcnnMate = mcnn
        gdtbSNAME = New DataTable

        SubSNAME_Get()
        SubSNAME_Get()                  '読み直しても表は作り直せる

        Assert.Equal("名称２", FncSname_NM_Get(2))
        ' A code absent from the table gives an empty string.
        Assert.Equal("", FncSname_NM_Get(40))
    End Sub

End Class
