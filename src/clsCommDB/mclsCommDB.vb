Namespace clsCommDB

    ''' <summary>
    ''' 共通処理: 初期設定ファイル、データベース接続、システム日付、メッセージ、エラーログ、ＣＳＶ書出し
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>
        ''' The ini file, the user folders and relative log paths are all built from this, so it
        ''' must be set before pfc共通開始.
        ''' </summary>
        Public mstrPATH As String                   'プログラムのフォルダー
        Public Xml初期設定 As XmlIniData
        ''' <summary>
        ''' Created here and opened by pfcDBOpen. Every query in this class uses it.
        ''' </summary>
        Public mcnnMate As New OracleClient.OracleConnection

        ''' <summary>
        ''' Set by pfc共通開始 from whether the user's folder exists.
        ''' </summary>
        Public gintSYS_TYPE As Integer              '1: ユーザー別フォルダーあり
        Public mstrUSER_DIR As String
        Public gstrUSER_ID As String

        ''' <summary>
        ''' The date is held as an integer in yyyyMMdd form, so a later day always compares larger.
        ''' </summary>
        Public mintSYSDATE As Integer               'yyyyMMdd
        Public mintSYSDATE_Time As Integer          'HHmmss
        Public mstrMsg_1 As String

        'ＣＳＶ書出し
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>0 書込可、1 作成不可、2 使用中、9 キャンセル</summary>
        Public mintCSV_Write_Status As Integer

        ''' <summary>
        ''' The path starts with '\' because it is appended directly to mstrPATH.
        ''' </summary>
        Private Const mstrIni_File As String = "\INI\初期設定.xml"
        Private mencShift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' One serializer is used for both reading and writing, so the file format stays the same
        ''' both ways.
        ''' </summary>
        Private mserializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlIniData))

        ''' <summary>初期設定ファイルの内容 (要素名はフィールド名)</summary>
        Public Structure XmlIniData
            ''' <summary>
            ''' Elements are named after the fields. A renamed field no longer matches older files
            ''' and is read as Nothing.
            ''' </summary>
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public Xml下代表示 As String
            Public XmlTotalPage As String
            Public XmlMATE As String
        End Structure

        ''' <summary>
        ''' 初期設定ファイルを読み、システム区分とユーザーを決める。読めなければ False。
        ''' </summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                ' Any failure, such as a missing file or bad XML, returns False and leaves Xml初期設定
                ' as it was.
                Using sr As New System.IO.StreamReader(mstrPATH & mstrIni_File, mencShift_JIS)
                    Xml初期設定 = CType(mserializer.Deserialize(sr), XmlIniData)
                End Using
            Catch ex As Exception
                Return False
            End Try

            'ユーザー別フォルダー (mstrPATH\USER\ユーザーID) があればシステム区分 1
            mstrUSER_DIR = "USER"
            ' The Windows login name is used, so the system type can differ per login on the same
            ' program folder.
            gstrUSER_ID = Environment.UserName
            If System.IO.Directory.Exists(mstrPATH & "\" & mstrUSER_DIR & "\" & gstrUSER_ID) Then
                gintSYS_TYPE = 1
            Else
                gintSYS_TYPE = 0
            End If
            Return True
        End Function

        ''' <summary>初期設定ファイルに Xml初期設定 を書き戻す。</summary>
        Public Sub psb共通終了()
            ' The file is overwritten in full, including every field changed in memory since it
            ' was read.
            Using sw As New System.IO.StreamWriter(mstrPATH & mstrIni_File, False, mencShift_JIS)
                mserializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Xmlオラクル の接続文字列で mcnnMate を開く。</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                ' On failure, such as a bad connection string or an unreachable server, this
                ' returns False. Nothing is logged.
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>データベースの日時を mintSYSDATE (yyyyMMdd) と mintSYSDATE_Time (HHmmss) に読む。</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim strSql As String = "SELECT SYSDATE FROM DUAL"
            Try
                Dim rdr As OracleClient.OracleDataReader = New OracleClient.OracleCommand(strSql, mcnnMate).ExecuteReader
                rdr.Read()
                Dim dtmNow As Date = CDate(rdr(0))
                rdr.Close()
                ' The time is formatted and then converted; for example, 13:05:09 becomes '130509'
                ' and then 130509. Both values fit in Integer.
                mintSYSDATE = CInt(Format(dtmNow, "yyyyMMdd"))
                mintSYSDATE_Time = CInt(Format(dtmNow, "HHmmss"))
                Return True
            Catch ex As Exception
                ' The SQL text is logged under the fixed ID "clsCommDB".
                psbログ出力ERR("clsCommDB", strSql, Nothing)
                Return False
            End Try
        End Function

        ''' <summary>メッセージマスタの CD intFrom～intTo を読み、最初の文を mstrMsg_1 に入れる。無ければ False。</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            ' ORDER BY CD makes the lowest code in the range the row that is returned.
            Dim strSql As String = "SELECT MSG FROM MSGMF WHERE CD BETWEEN :CD_FROM AND :CD_TO ORDER BY CD"
            mstrMsg_1 = ""
            Try
                Dim cmd As New OracleClient.OracleCommand(strSql, mcnnMate)
                cmd.Parameters.AddWithValue(":CD_FROM", intFrom)
                cmd.Parameters.AddWithValue(":CD_TO", intTo)
                Dim rdr As OracleClient.OracleDataReader = cmd.ExecuteReader
                ' The function name acts as the result: True only if a row exists. Otherwise
                ' mstrMsg_1 stays "".
                FncGET_MSG = rdr.Read()
                If FncGET_MSG Then mstrMsg_1 = CStr(rdr("MSG"))
                rdr.Close()
            Catch ex As Exception
                psbログ出力ERR("clsCommDB", strSql, Nothing)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' エラーログ (XmlLOG_PATH\ERR_yyyyMMdd.log、相対なら mstrPATH 基準) に日時、PGMID、内容 (SQL) を追記する。
        ''' </summary>
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal objForm As Object)
            ' & "" turns Nothing into "". An empty path is not rooted, so the log then goes
            ' straight into the mstrPATH folder.
            Dim strDir As String = Xml初期設定.XmlLOG_PATH & ""
            If System.IO.Path.IsPathRooted(strDir) = False Then
                strDir = mstrPATH & "\" & strDir
            End If
            Try
                ' CreateDirectory does nothing when the folder already exists.
                System.IO.Directory.CreateDirectory(strDir)
                ' There is one file per day, and True appends to it.
                Using sw As New System.IO.StreamWriter(strDir & "\ERR_" & Format(Now, "yyyyMMdd") & ".log", True, mencShift_JIS)
                    sw.Write(Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strPGMID & " " & strText & vbCrLf)
                End Using
            Catch ex As Exception
                'ログが書けなくても呼出し元の処理は続ける
            End Try
        End Sub

        ''' <summary>
        ''' 保存ダイアログで書出し先を選ばせ、mstrCSV_Write_File_Name と mintCSV_Write_Status を設定する。
        ''' </summary>
        Public Function pfcCSV_Write_Main() As Boolean
            mstrCSV_Write_File_Name = ""
            ' Status starts at 9, so closing the dialog without OK leaves the cancel status.
            mintCSV_Write_Status = 9
            Using dlg As New SaveFileDialog
                With dlg
                    .Title = mstrCSV_Write_Title
                    .InitialDirectory = mstrCSV_Write_Path
                    .FileName = mstrCSV_Write_Name
                    .Filter = mstrCSV_Write_Filter
                    ' The overwrite prompt is off. Whether the file can be written is tested below
                    ' instead.
                    .OverwritePrompt = False
                    If .ShowDialog() <> DialogResult.OK Then Return False
                    mstrCSV_Write_File_Name = .FileName
                End With
            End Using
            '拡張子が無ければ付ける
            If mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) = False Then
                ' The extension test ignores case, so 'A.CSV' is kept as it is when Filter_Chk is
                ' '.csv'.
                mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
            End If

            '書込めるか開いてみる
            Try
                ' OpenOrCreate makes an empty file when none exists and leaves existing contents
                ' as they are. FileShare.None fails if another process has the file open.
                Using fs As New System.IO.FileStream(mstrCSV_Write_File_Name, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write, System.IO.FileShare.None)
                End Using
            Catch ex As System.IO.IOException When (ex.HResult And &HFFFF) = 32
                ' This case is picked out by the low 16 bits of HResult. Every other error gives
                ' status 1.
                mintCSV_Write_Status = 2    '他のプログラムで使用中
                Return False
            Catch ex As Exception
                mintCSV_Write_Status = 1    '作成不可
                Return False
            End Try
            mintCSV_Write_Status = 0
            ' The folder is remembered so the next dialog opens there.
            mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
            Return True
        End Function

        ''' <summary>書出しファイルに１行書く (Shift_JIS)。blnAppend False で新しく作る。</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                ' blnAppend False replaces the file, so the first line written to a file should
                ' pass False. Each call opens and closes the file.
                Using sw As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, mencShift_JIS)
                    sw.Write(strData & vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                ' Failure returns False and is not logged.
                Return False
            End Try
        End Function

    End Class

End Namespace
