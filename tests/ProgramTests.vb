Imports System.Text
Imports System.Xml.Linq

''' <summary>
''' 利用者と同じ動かし方: ビルドしたプログラムを自分のフォルダー (設定・データベース付き) で Mono から起動し、
''' xdotool でキーを送る (Xvfb の DISPLAY が要る)。
''' </summary>
Public Class Prog
    Implements IDisposable

    Public ReadOnly mstrDir As String = NewFolder()
    Public mproc As Process

    Public Sub New(Optional ByVal strSql As String = "")
        For Each strFile In {"MT0541.exe", "OracleClient.dll", "Mono.Data.Sqlite.dll", Path.Combine("INI", "初期設定.xml")}
            File.Copy(Path.Combine(mstrBin, strFile), Path.Combine(mstrDir, strFile))
        Next
        CreateDb(Path.Combine(mstrDir, "MATE.db"), strSql)
    End Sub

    ''' <summary>設定ファイル (INI\初期設定.xml) の１項目。</summary>
    Public Property Ini(ByVal strName As String) As String
        Get
            Return XDocument.Load(Path.Combine(mstrDir, "INI", "初期設定.xml")).Root.Element(strName).Value
        End Get
        Set(ByVal value As String)
            Dim strFile As String = Path.Combine(mstrDir, "INI", "初期設定.xml")
            Dim xdoc As XDocument = XDocument.Load(strFile)
            xdoc.Root.Element(strName).Value = value
            Using sw As New StreamWriter(strFile, False, Encoding.GetEncoding("Shift_JIS"))
                xdoc.Save(sw)
            End Using
        End Set
    End Property

    ''' <summary>起動して範囲画面が出るのを待つ。</summary>
    Public Sub Start()
        Dim psi As New ProcessStartInfo("mono", "MT0541.exe") With {.WorkingDirectory = mstrDir, .UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        mproc = Process.Start(psi)
        Focus(WaitWindow("MT0541棚卸記入表"))
    End Sub

    ''' <summary>題名にその文字列を含むウインドウが出るまで待ち、その ID を返す。</summary>
    Public Function WaitWindow(ByVal strTitle As String) As String
        Dim strId As String = Xdo("search --sync --onlyvisible --name """ & strTitle & """", 60).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault
        Assert.False(String.IsNullOrEmpty(strId), "no window: " & strTitle)
        Threading.Thread.Sleep(700)
        Return strId
    End Function

    Public Sub Focus(ByVal strId As String)
        Xdo("windowfocus --sync " & strId)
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

    ''' <summary>プログラムが終わるまで待ち、終わったかを返す。</summary>
    Public Function WaitExit(Optional ByVal intSec As Integer = 20) As Boolean
        Return mproc.WaitForExit(intSec * 1000)
    End Function

    Private Shared Function Xdo(ByVal strArgs As String, Optional ByVal intSec As Integer = 10) As String
        Dim psi As New ProcessStartInfo("timeout", intSec & " xdotool " & strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using proc As Process = Process.Start(psi)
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
<Collection("Program")>
Public Class ProgramTests

    <Fact>
    Public Sub Start_OpensDialogAndWritesDefaultDefinition()
        Using prog As New Prog
            prog.Start()
            Dim strDef As String = File.ReadAllText(Path.Combine(prog.mstrDir, "INI", "MT0541_価格変更ＣＳＶ作成.xml"), Encoding.GetEncoding("Shift_JIS"))
            Assert.Contains("棚 卸 記 入 表", strDef)
        End Using
    End Sub

    <Fact>
    Public Sub F8_WritesCsvOfStoreWithTaxInclusivePrices()
        Using prog As New Prog
            Dim strCsv As String = Path.Combine(prog.mstrDir, "out", "tana.csv")
            Directory.CreateDirectory(Path.GetDirectoryName(strCsv))
            prog.Start()
            prog.Keys("F8")
            prog.Focus(prog.WaitWindow("ＣＳＶ書出し"))
            prog.Type(strCsv)
            prog.Keys("Return")
            For i As Integer = 1 To 40
                If File.Exists(strCsv) AndAlso File.ReadAllLines(strCsv).Length >= 6 Then Exit For
                Threading.Thread.Sleep(250)
            Next
            Threading.Thread.Sleep(500)
            Assert.Equal({
                "棚卸記入表(MT0541)",
                "店舗,棚番,部門,部門名称,商品,在庫数,実在庫,,,,,,",
                "1,101,菓子,@4901234567890,チョコレート,1,198,198,217,120.50,120.50,132.55,",
                "1,102,飲料,@4901234567891,緑茶５００ｍｌ,9,150,150,150,90.00,90.00,90.00,",
                "1,201,洗剤,@4901234567892,洗濯洗剤,9,398,398,437,250.25,250.25,250.25,",
                "1,999,,@4901234567893,特売品,2,100,100,100,60.00,60.00,60.00,"},
                File.ReadAllLines(strCsv, Encoding.GetEncoding("Shift_JIS")))
            'F1 で終わると、書き出したフォルダーが次回のために残る
            prog.Keys("F1")
            Assert.True(prog.WaitExit())
            Assert.Equal(Path.GetDirectoryName(strCsv), prog.Ini("XmlCSV_WRITE_PATHLast"))
        End Using
    End Sub

    <Fact>
    Public Sub F8_NoProductsShowsMessage15AndWritesNoFile()
        Using prog As New Prog
            prog.Start()
            prog.Type("9")
            prog.Keys("F8")
            prog.Focus(prog.WaitWindow("^MT0541$"))
            Assert.Empty(Directory.GetFiles(prog.mstrDir, "*.csv", SearchOption.AllDirectories))
        End Using
    End Sub

End Class
