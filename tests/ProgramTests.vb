''' <summary>
''' 利用者と同じ動かし方: ビルドしたプログラムを自分のフォルダー (設定・データベース付き) で Mono から起動し、
''' xdotool でキーを送る (Xvfb の DISPLAY が要る)。
''' </summary>
Public Class Prog
    Implements IDisposable

    ''' <summary>
    ''' Each Prog gets its own folder, so settings and database changes never carry over between
    ''' tests.
    ''' </summary>
    Public ReadOnly mstrDir As String = NewFolder()
    Public mproc As Process
    Public mstrMain As String

    Public Sub New()
        ' The program, its two libraries and the setup file are copied from the build output,
        ' keeping INI\初期設定.xml at the same relative place.
        For Each strFile In {"MT0541.exe", "OracleClient.dll", "Mono.Data.Sqlite.dll", Path.Combine("INI", "初期設定.xml")}
            File.Copy(Path.Combine(mstrBin, strFile), Path.Combine(mstrDir, strFile))
        Next
        CreateDb(Path.Combine(mstrDir, "MATE.db"))
    End Sub

    Public Function FilePath(ByVal ParamArray strParts() As String) As String
        Return Path.Combine({mstrDir}.Concat(strParts).ToArray)
    End Function

    ''' <summary>設定ファイル (INI\初期設定.xml) の１項目。</summary>
    Public Property Ini(ByVal strName As String) As String
        Get
            ' Element returns Nothing for an absent name, so the setting must already exist in the
            ' file.
            Return XDocument.Load(FilePath("INI", "初期設定.xml")).Root.Element(strName).Value
        End Get
        Set(ByVal value As String)
            Dim xdoc As XDocument = XDocument.Load(FilePath("INI", "初期設定.xml"))
            xdoc.Root.Element(strName).Value = value
            Using sw As New StreamWriter(FilePath("INI", "初期設定.xml"), False, Encoding.GetEncoding("Shift_JIS"))
                xdoc.Save(sw)
            End Using
        End Set
    End Property

    ''' <summary>起動して範囲画面が出るのを待つ。</summary>
    Public Sub Start()
        ' The working directory is the test folder, so the copied INI folder and MATE.db sit
        ' beside the program.
        Dim psi As New ProcessStartInfo("mono", "MT0541.exe") With {.WorkingDirectory = mstrDir, .UseShellExecute = False}
        ' MONO_IOMAP=all lets Mono resolve Windows-style paths, such as backslashes and mismatched
        ' case, on Linux.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        mproc = Process.Start(psi)
        ' The main title is matched exactly, and its ID is kept because ClickMain clicks inside
        ' that window.
        mstrMain = WaitWindow("^MT0541棚卸記入表$")
        ClickMain()
    End Sub

    ''' <summary>
    ''' 名前 (正規表現) のウインドウが出るまで待ち、その ID を返す。Mono は WM_NAME に UTF-8 を
    ''' Latin-1 と見て書くので、同じ形にして探す。Mono では部品 (ラベル等) の表示文字も名前になる。
    ''' </summary>
    Public Function WaitWindow(ByVal strTitle As String) As String
        ' Example: each kanji in the title is three UTF-8 bytes, so it becomes three Latin-1
        ' characters in the searched name.
        Dim strName As String = Encoding.GetEncoding("ISO-8859-1").GetString(Encoding.UTF8.GetBytes(strTitle))
        ' search --sync keeps polling until a match appears and the 30-second timeout ends it
        ' otherwise, leaving empty output; the last ID is taken when several windows match.
        Dim strId As String = Xdo("search --sync --onlyvisible --name """ & strName & """", 30).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault
        Assert.False(String.IsNullOrEmpty(strId), "no window: " & strTitle)
        Threading.Thread.Sleep(700)
        Return strId
    End Function

    ''' <summary>範囲画面の店舗コード欄をクリックして、キー入力を範囲画面に向ける (ダイアログを閉じた後に要る)。</summary>
    Public Sub ClickMain()
        ' Coordinates are relative to the main window; the click gives it keyboard focus.
        Xdo("mousemove --window " & mstrMain & " 240 120 click 1")
        Threading.Thread.Sleep(300)
    End Sub

    ''' <summary>xdotool key の書き方でキーを送る (例: "F8", "shift+F5", "Return")。</summary>
    Public Sub Keys(ByVal strKeys As String)
        Xdo("key --delay 150 " & strKeys)
        Threading.Thread.Sleep(500)
    End Sub

    Public Sub Type(ByVal strText As String)
        Xdo("type --delay 50 """ & strText & """")
        Threading.Thread.Sleep(300)
    End Sub

    ''' <summary>F1 で終わるのを待ち、終わったかを返す。</summary>
    Public Function F1Exit() As Boolean
        ClickMain()
        Keys("F1")
        ' False means the process was still running after 20 seconds; Dispose then kills it.
        Return mproc.WaitForExit(20000)
    End Function

    Private Shared Function Xdo(ByVal strArgs As String, Optional ByVal intSec As Integer = 10) As String
        ' Wrapping xdotool in timeout ends a hung call after intSec seconds.
        Dim psi As New ProcessStartInfo("timeout", intSec & " xdotool " & strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using proc As Process = Process.Start(psi)
            ' Output is read to the end before WaitForExit so a full pipe cannot block the child
            ' process.
            Dim strOut As String = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            Return strOut
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mproc IsNot Nothing AndAlso Not mproc.HasExited Then mproc.Kill()
    End Sub
End Class

''' <summary>プログラムの仕事をひとつずつ、利用者と同じ操作で。</summary>
Public Class ProgramTests

    <Fact>
    Public Sub Start_OpensDialogWithDefaultDefinitionAndWritesIt()
        Using prog As New Prog
            prog.Start()
            ' With Mono a label's text is also a window name, so this waits for store 1's name
            ' beside its code.
            prog.WaitWindow("^本店$")      '店舗 1 の名称
            Assert.Contains("棚 卸 記 入 表", File.ReadAllText(prog.FilePath("INI", "MT0541_価格変更ＣＳＶ作成.xml"), Encoding.GetEncoding("Shift_JIS")))
        End Using
    End Sub

    <Fact>
    Public Sub F8_WritesCsvWithTaxInclusivePricesAndF1KeepsFolder()
        Using prog As New Prog
            Dim strCsv As String = prog.FilePath("out", "tana.csv")
            Directory.CreateDirectory(Path.GetDirectoryName(strCsv))
            ' Settings are changed before Start so the program sees them when it starts.
            prog.Ini("XmlMATE") = "2"
            prog.Start()
            prog.Keys("F8")
            prog.WaitWindow("ＣＳＶ書出し$")
            prog.Type(strCsv)
            prog.Keys("Return")
            prog.WaitWindow("^ＣＳＶ書出しが終了しました。$")
            ' The tax-included columns fit 10% with fractions cut: 198 gives 217 and 120.50 gives
            ' 132.55.
            Assert.Equal({
                "棚卸記入表(MT0541)",
                "店舗,棚番,部門,部門名称,商品,商品名称,メーカー,メーカー名称,在庫数,実在庫,,,,,,",
                "1,101,菓子,@4901234567890,チョコレート,CH-01,BR,M,1,198,198,217,120.50,120.50,132.55,",
                "1,102,飲料,@4901234567891,緑茶５００ｍｌ,GT-05,GR,L,9,150,150,150,90.00,90.00,90.00,",
                "1,201,洗剤,@4901234567892,洗濯洗剤,SN-10,WH,L,9,398,398,437,250.25,250.25,250.25,",
                "1,999,,@4901234567893,特売品,TK-99, , ,2,100,100,100,60.00,60.00,60.00,"},
                File.ReadAllLines(strCsv, Encoding.GetEncoding("Shift_JIS")))
            'F1 で終わると、書き出したフォルダーが次回のために残る
            Assert.True(prog.F1Exit())
            ' After F1 the folder of the written CSV is stored as XmlCSV_WRITE_PATHLast for the
            ' next run.
            Assert.Equal(Path.GetDirectoryName(strCsv), prog.Ini("XmlCSV_WRITE_PATHLast"))
        End Using
    End Sub

    <Fact>
    Public Sub F8_NoProductsShowsMessage15AndWritesNoFile()
        Using prog As New Prog
            prog.Start()
            ' ctrl+a selects the store code already in the focused box so typing 9 replaces it.
            prog.Keys("ctrl+a")
            prog.Type("9")                 '商品の無い店舗
            prog.Keys("F8")
            ' Only a message window titled MT0541 appears, and no CSV is written anywhere below
            ' the folder.
            prog.WaitWindow("^MT0541$")
            Assert.Empty(Directory.GetFiles(prog.mstrDir, "*.csv", SearchOption.AllDirectories))
        End Using
    End Sub

    <Fact>
    Public Sub F8_SystemType1_CopiesUserFileToCsvFolder()
        Using prog As New Prog
            ' With XmlCSV_WRITE_Last 1 the file is written to USER\ plus the login name and copied
            ' to the CSV folder, which the byte comparison checks.
            Dim strUser As String = prog.FilePath("USER", Environment.UserName)
            Directory.CreateDirectory(strUser)
            Directory.CreateDirectory(prog.FilePath("out"))
            prog.Ini("XmlCSV_WRITE_PATHLast") = prog.FilePath("out")
            prog.Ini("XmlCSV_WRITE_Last") = "1"
            prog.Start()
            prog.Keys("F8")
            prog.WaitWindow("ＣＳＶ書出し$")
            ' Escape cancels; ClickMain is needed afterwards because the closed dialog leaves
            ' focus elsewhere.
            prog.Keys("Escape")            'キャンセルでは何も写さない
            prog.WaitWindow("^ＣＳＶ書出しを中止しました。$")
            Assert.Empty(Directory.GetFiles(prog.FilePath("out")))
            prog.ClickMain()
            prog.Keys("F8")
            prog.WaitWindow("ＣＳＶ書出し$")
            prog.Keys("Return")            'ユーザーのフォルダーに既定の名前で書く
            prog.WaitWindow("^ＣＳＶ書出しが終了しました。$")
            Assert.Equal(File.ReadAllBytes(Path.Combine(strUser, "棚卸記入表_MT0541.csv")), File.ReadAllBytes(prog.FilePath("out", "棚卸記入表_MT0541.csv")))
            File.Delete(prog.FilePath("out", "棚卸記入表_MT0541.csv"))
            prog.ClickMain()
            prog.Keys("F8")                '２回目も同じＣＳＶフォルダーへ写す
            prog.WaitWindow("ＣＳＶ書出し$")
            prog.Keys("Return")
            prog.WaitWindow("^ＣＳＶ書出しが終了しました。$")
            Assert.True(File.Exists(prog.FilePath("out", "棚卸記入表_MT0541.csv")))
            Assert.True(prog.F1Exit())
            Assert.Equal(prog.FilePath("out"), prog.Ini("XmlCSV_WRITE_PATHLast"))
        End Using
    End Sub

    <Fact>
    Public Sub ShiftF5_PrinterKeptAcrossRestart()
        Using prog As New Prog
            prog.Start()
            ' The printer name typed in the settings window then shows as a window name in the
            ' header.
            prog.Keys("shift+F5")
            prog.WaitWindow("^MT0541 設定$")
            prog.Type("TESTPRN")
            prog.Keys("Return")
            prog.WaitWindow("^TESTPRN$")
            Assert.True(prog.F1Exit())
            ' Start runs again in the same folder, so the header proves F1 saved the name.
            prog.Start()
            prog.WaitWindow("^TESTPRN$")      '次の起動でヘッダーに出る
        End Using
    End Sub

    <Fact>
    Public Sub ShiftF1_ChangesStaffAndF1SavesIt()
        Using prog As New Prog
            prog.Start()
            prog.Keys("shift+F1")
            prog.WaitWindow("^担当者変更$")
            prog.Type("2")
            prog.Keys("Tab")
            prog.Type("2222")
            prog.Keys("Return")
            prog.WaitWindow("^00002$")
            Assert.True(prog.F1Exit())
            Assert.Equal("00002", prog.Ini("Xml担当者"))
        End Using
    End Sub

End Class
