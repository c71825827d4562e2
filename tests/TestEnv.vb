''' <summary>テスト用の作業フォルダーとデータベース (schema.sql + sample.sql) を作る。</summary>
Public Module TestEnv

    ''' <summary>
    ''' The build output folder, holding DB\schema.sql, DB\sample.sql and the files Prog copies.
    ''' </summary>
    Public ReadOnly mstrBin As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function NewFolder() As String
        ' A GUID in N form keeps each folder name unique; INI is created up front because the
        ' settings file goes there.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt0541_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        Return strDir
    End Function

    ''' <summary>schema.sql と sample.sql、続けて strSql を流した SQLite ファイルを作る。</summary>
    Public Sub CreateDb(ByVal strFile As String, Optional ByVal strSql As String = "")
        Using cnn As New SqliteConnection("Data Source=" & strFile)
            cnn.Open()
            ' Each script runs as one command, SQLite executing every statement in it; Open
            ' creates the file if missing.
            For Each strText In {File.ReadAllText(Path.Combine(mstrBin, "DB", "schema.sql")),
                                 File.ReadAllText(Path.Combine(mstrBin, "DB", "sample.sql")), strSql & ";"}
                Using cmd As New SqliteCommand(strText, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>CreateDb で作ったファイルをスタンドインで開く。</summary>
    Public Function OpenDb(Optional ByVal strSql As String = "") As OracleClient.OracleConnection
        ' Every call uses a new folder, so each connection has its own database; the caller closes
        ' it.
        Dim strFile As String = Path.Combine(NewFolder(), "MATE.db")
        CreateDb(strFile, strSql)
        Dim cnn As New OracleClient.OracleConnection("Data Source=" & strFile)
        cnn.Open()
        Return cnn
    End Function

End Module
