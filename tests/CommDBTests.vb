''' <summary>
''' Checks mclsCommDB in a fresh temporary folder: fnc準備 writes INI\初期設定.xml in Shift_JIS with
''' Xmlオラクル pointing at a SQLite file, then calls pfc共通開始 and pfcDBOpen in that order and returns
''' the opened object. The tests cover the settings round trip through psb共通終了, message lookup by
''' number range, CSV line writing, the save dialog's status codes and the error log for a failed
''' query. The modal save dialog is answered by a WinForms Timer whose Tick runs inside the dialog's
''' message loop.
''' </summary>
Public Class CommDBTests
    ''' <summary>
    ''' Used both to write the settings file and to build or decode what the class writes back, so
    ''' the byte comparisons depend on it.
    ''' </summary>
    Private ReadOnly mencShift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>一時フォルダーに INI\初期設定.xml と MATE.db (blnSchema なら schema.sql と sample.sql 入り) を作り、開始・接続した共通部品を返す。</summary>
    Private Function fnc準備(Optional ByVal blnSchema As Boolean = True) As mclsCommDB
        Dim strDir As String = NewFolder()
        Dim strDb As String = IO.Path.Combine(strDir, "MATE.db")
        If blnSchema Then
            CreateDb(strDb)
        Else
            ' A zero-length file opens as an empty SQLite database, so MSGMF and the other tables
            ' are absent and any query on them fails.
            IO.File.WriteAllBytes(strDb, New Byte() {})
        End If
        Dim udtIni As New mclsCommDB.XmlIniData With {.Xml名称 = "本部", .Xml担当者 = "00001", .XmlLOG_PATH = "LOG", .Xmlオラクル = "Data Source=" & strDb}
        Using sw As New IO.StreamWriter(IO.Path.Combine(strDir, "INI", "初期設定.xml"), False, mencShift_JIS)
            Call New Xml.Serialization.XmlSerializer(GetType(mclsCommDB.XmlIniData)).Serialize(sw, udtIni)
        End Using
        ' mstrPATH must be set before pfc共通開始, which looks for INI\初期設定.xml under it and returns
        ' False when it is missing.
        Dim obj As New mclsCommDB With {.mstrPATH = strDir}
        Assert.True(obj.pfc共通開始(Nothing))
        Assert.True(obj.pfcDBOpen())
        Return obj
    End Function

    <Fact>
    Public Sub 共通終了で書いた設定を次の共通開始で読む()
        Dim obj As mclsCommDB = fnc準備()
        With obj.Xml初期設定
            .Xml担当者 = "00123"
            .Xml担当Level = "5"
            .XmlCSV_WRITE_PATHLast = "/tmp/ＣＳＶ"
        End With
        obj.psb共通終了()

        Dim obj2 As New mclsCommDB With {.mstrPATH = obj.mstrPATH}
        Assert.True(obj2.pfc共通開始(Nothing))
        With obj2.Xml初期設定
            Assert.Equal("00123", .Xml担当者)
            Assert.Equal("5", .Xml担当Level)
            Assert.Equal("/tmp/ＣＳＶ", .XmlCSV_WRITE_PATHLast)
            Assert.Equal("本部", .Xml名称)
        End With
        ' The file rewritten by psb共通終了 must declare Shift_JIS; the test expects the lower-case
        ' form.
        Assert.Contains("encoding=""shift_jis""", IO.File.ReadAllText(IO.Path.Combine(obj.mstrPATH, "INI", "初期設定.xml"), mencShift_JIS))

        '設定ファイルが無ければ False
        Assert.False(New mclsCommDB With {.mstrPATH = obj.mstrPATH & "_無し"}.pfc共通開始(Nothing))
    End Sub

    <Theory>
    <InlineData(26, 26, True, "ＣＳＶ書出し中です。")>
    <InlineData(16, 20, True, "入力エラーがあります。確認してください。")>
    <InlineData(1, 14, False, "")>
    Public Sub メッセージを読む(ByVal intFrom As Integer, ByVal intTo As Integer, ByVal blnFound As Boolean, ByVal strMsg As String)
        Dim obj As mclsCommDB = fnc準備()
        ' Each case passes a From/To message number range; with no matching row the test expects
        ' False and an empty mstrMsg_1.
        Assert.Equal(blnFound, obj.FncGET_MSG(intFrom, intTo))
        Assert.Equal(strMsg, obj.mstrMsg_1)
    End Sub

    <Fact>
    Public Sub CSV行を新規と追記でShift_JISで書く()
        Dim obj As mclsCommDB = fnc準備(False)
        obj.mstrCSV_Write_File_Name = IO.Path.Combine(obj.mstrPATH, "a.csv")
        ' False recreates the file, so the next call replaces 旧データ; True appends, and every line
        ' ends in CR LF, as the expected bytes show.
        Assert.True(obj.pfcCSV_Write_Item("MT0541", False, "旧データ"))
        Assert.True(obj.pfcCSV_Write_Item("MT0541", False, "価格変更(MT0541)"))
        Assert.True(obj.pfcCSV_Write_Item("MT0541", True, "店舗,商品名"))
        Assert.Equal(mencShift_JIS.GetBytes("価格変更(MT0541)" & vbCrLf & "店舗,商品名" & vbCrLf), IO.File.ReadAllBytes(obj.mstrCSV_Write_File_Name))

        '書けないときは False
        obj.mstrCSV_Write_File_Name = IO.Path.Combine(obj.mstrPATH, "無し", "a.csv")
        ' The folder 無し does not exist, so opening the file fails and the function reports False
        ' instead of throwing.
        Assert.False(obj.pfcCSV_Write_Item("MT0541", False, "x"))
    End Sub

    ''' <summary>保存ダイアログに名前を入れて保存 (Nothing ならキャンセル) し、状態を見る。</summary>
    <Theory>
    <InlineData("b", 0)>
    <InlineData("無し/c.csv", 1)>
    <InlineData("使用中.csv", 2)>
    <InlineData(Nothing, 9)>
    Public Sub 保存ダイアログの状態(ByVal strName As String, ByVal intStatus As Integer)
        Dim obj As mclsCommDB = fnc準備(False)
        Dim strDir As String = obj.mstrPATH
        With obj
            .mstrCSV_Write_Title = "ＣＳＶ書出し"
            .mstrCSV_Write_Path = strDir
            .mstrCSV_Write_Name = "初期.csv"
            .mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
            .mstrCSV_Write_Filter_Chk = ".CSV"
        End With
        'ダイアログが開いたら名前を入れて保存、またはキャンセル
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick,
            Sub()
                tmr.Stop()
                Dim frm As Form = Application.OpenForms.OfType(Of Form).Last(Function(f) f.Text = "ＣＳＶ書出し")
                If strName Is Nothing Then
                    frm.CancelButton.PerformClick()
                Else
                    ' The file-name box is found by its initial text from mstrCSV_Write_Name and
                    ' receives a full path.
                    frm.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "初期.csv").Text = IO.Path.Combine(strDir, strName)
                    frm.AcceptButton.PerformClick()
                End If
            End Sub
        tmr.Start()
        ' The file is held with FileShare.None for the whole call, so choosing 使用中.csv must end in
        ' status 2.
        Using fs As New IO.FileStream(IO.Path.Combine(strDir, "使用中.csv"), IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            obj.pfcCSV_Write_Main()
        End Using

        If intStatus = 9 Then
            Assert.DoesNotContain(obj.mintCSV_Write_Status, {0, 1, 2})
        Else
            Assert.Equal(intStatus, obj.mintCSV_Write_Status)
        End If
        If intStatus = 0 Then
            ' Expected: b gets the extension from mstrCSV_Write_Filter_Chk, giving b.CSV in the
            ' same folder, and mstrCSV_Write_Path stays that folder.
            Assert.Equal(IO.Path.Combine(strDir, "b.CSV"), obj.mstrCSV_Write_File_Name)
            Assert.Equal(strDir, obj.mstrCSV_Write_Path)
        End If
    End Sub

    <Fact>
    Public Sub 失敗したSQLをエラーログに書く()
        Dim obj As mclsCommDB = fnc準備(False)  'MSGMF の無い空のデータベース
        Assert.False(obj.FncGET_MSG(15, 15))
        ' The log name carries the current day in yyyyMMdd form.
        Dim strLog As String = IO.File.ReadAllText(IO.Path.Combine(obj.mstrPATH, "LOG", "ERR_" & Format(Now, "yyyyMMdd") & ".log"), mencShift_JIS)
        Assert.Contains("SELECT MSG FROM MSGMF", strLog)
    End Sub
End Class
