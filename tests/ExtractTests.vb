''' <summary>Fnc棚卸記入表A をスタンドイン経由で: 店舗・分類・部門・日付の範囲、店舗ロック、外部結合。</summary>
Public Class ExtractTests

    ' 期待値は「店舗:商品コード末尾3桁」を TENPO, BUMON, SYOHN の順に並べたもの
    <Theory>
    <InlineData(0, 99999, 0, 9999, 0, 9999, 0, 99999999, 0, "0:895,1:890,1:891,1:892,1:893,2:890")>
    <InlineData(2, 2, 0, 9999, 0, 9999, 0, 99999999, 0, "2:890")>
    <InlineData(1, 2, 10, 10, 0, 9999, 0, 99999999, 0, "1:890,1:891,2:890")>
    <InlineData(1, 1, 0, 9999, 200, 999, 0, 99999999, 0, "1:892,1:893")>
    <InlineData(1, 1, 0, 9999, 102, 102, 0, 99999999, 0, "1:891")>
    <InlineData(0, 99999, 0, 9999, 0, 9999, 20260501, 20260601, 0, "1:891,1:892")>
    <InlineData(0, 99999, 0, 9999, 0, 9999, 20260701, 20260701, 0, "1:893")>
    <InlineData(2, 2, 0, 9999, 0, 9999, 0, 99999999, 1, "0:895")>
    Public Sub Fnc棚卸記入表A_Ranges(ByVal intTS As Integer, ByVal intTE As Integer, ByVal intGS As Integer, ByVal intGE As Integer,
                                  ByVal intBS As Integer, ByVal intBE As Integer, ByVal intDS As Integer, ByVal intDE As Integer,
                                  ByVal intLock As Integer, ByVal strExpected As String)
        Dim dtb As New DataTable

        ' Adds a store-0 row whose code ends in 895; it appears only when store 0 is in the range
        ' or when the lock is on.
        mcnnMate = OpenDb("INSERT INTO SYOHN VALUES (1, 0, 4901234567895, '店舗共通品', 101, 7001, 5001, 1, 100, 100, 50, 50, 1, 1, ' ', ' ', ' ', 0, 20260401, 0);")
        gintIni会社 = 1
        ' The lock is a shared global, so it is reset at the end to keep other tests unaffected.
        gintSyohnTenpoLock = intLock

        ' Ranges not under test are passed wide open; bounds are inclusive, as the case with equal
        ' date start and end still returning 1:893 shows.
        Assert.True(Fnc棚卸記入表A(dtb, intTS, intTE, intGS, intGE, intBS, intBE, 0, 999999, 0, 999999999, 0, 99999999, 0, 9999999999999, intDS, intDE))
        Assert.Equal(strExpected, String.Join(",", dtb.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("TENPO")) & ":" & Right(CStr(r("SYOHN")), 3))))
        gintSyohnTenpoLock = 0
    End Sub

    <Fact>
    Public Sub Fnc棚卸記入表A_FailingQueryReturnsFalseAndEmptyTable()
        Dim dtb As New DataTable
        dtb.Columns.Add("X")
        dtb.Rows.Add("old")
        ' Pointing the connection at a missing file makes the query fail.
        mcnnMate = New OracleClient.OracleConnection("Data Source=none.db")

        Assert.False(Fnc棚卸記入表A(dtb, 0, 99999, 0, 9999, 0, 9999, 0, 999999, 0, 999999999, 0, 99999999, 0, 9999999999999, 0, 99999999))
        ' The row added beforehand must be gone, so the table is cleared even when the query
        ' fails.
        Assert.Equal(0, dtb.Rows.Count)
    End Sub

End Class
