'=========================================================
'  スタブ: Oracle クライアントとサーバーの代わり
'  Oracle のサーバーもネイティブクライアントもここには無いため、
'  プログラムが呼ぶメンバーだけを System.Data.OracleClient の名前で持ち、
'  SQL を SQLite ファイル (Mono.Data.Sqlite) で実行する。
'  接続文字列の Data Source が SQLite ファイル (相対ならプログラムのフォルダー基準)。
'  Oracle の書き方は SQLite 用に直す: NVL( → IFNULL(、(+) の外部結合 → LEFT JOIN … ON、
'  SYSDATE → 現在の日時、FROM DUAL → 省略。
'=========================================================

Namespace System.Data.OracleClient

    Public Class OracleConnection

        Public Property ConnectionString As String = ""
        Friend mcnnSqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnection As String)
            ConnectionString = strConnection
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnSqlite Is Nothing Then Return ConnectionState.Closed
                Return mcnnSqlite.State
            End Get
        End Property

        ''' <summary>Data Source のファイルを開く。ファイルが無ければ Oracle と同じく接続できない。</summary>
        Public Sub Open()
            Dim builder As New Common.DbConnectionStringBuilder()
            builder.ConnectionString = ConnectionString
            ' Data Source is taken as a SQLite file path relative to the program folder, where the
            ' real OracleConnection treats it as an Oracle service name. A missing file raises
            ' OracleException carrying only the message.
            Dim strFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CStr(builder("Data Source")))
            If Not IO.File.Exists(strFile) Then
                Throw New OracleException("ORA-12154: " & strFile)
            End If
            mcnnSqlite = New SqliteConnection("Data Source=" & strFile)
            mcnnSqlite.Open()
        End Sub

        Public Sub Close()
            If mcnnSqlite IsNot Nothing Then mcnnSqlite.Close()
        End Sub
    End Class

    Public Class OracleException
        Inherits Exception
        Public Sub New(ByVal strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class

    Public Class OracleParameterCollection
        Friend mlstPara As New Collections.Generic.List(Of KeyValuePair(Of String, Object))

        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            ' Unlike the real collection, this AddWithValue returns nothing and stores the name
            ' without its leading colon; ExecuteReader adds the colon back.
            mlstPara.Add(New KeyValuePair(Of String, Object)(strName.TrimStart(":"c), objValue))
        End Sub
    End Class

    Public Class OracleCommand

        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSql As String, ByVal cnn As OracleConnection)
            CommandText = strSql
            Connection = cnn
        End Sub

        ''' <summary>全行を読んでから返す。列はすべて Object 型 (SQLite は行ごとに型が変わるため)。</summary>
        Public Function ExecuteReader() As OracleDataReader
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("OracleConnection is not open.")
            End If
            Dim dtb As New DataTable
            Using cmd As New SqliteCommand(fncSQLite変換(CommandText), Connection.mcnnSqlite)
                For Each prm In Parameters.mlstPara
                    cmd.Parameters.AddWithValue(":" & prm.Key, prm.Value)
                Next
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To rdr.FieldCount - 1
                        ' Every column is typed Object, so GetFieldType reports Object, whereas
                        ' the real reader reports each column's own type.
                        dtb.Columns.Add(rdr.GetName(i), GetType(Object))
                    Next
                    Dim objValues(rdr.FieldCount - 1) As Object
                    While rdr.Read()
                        rdr.GetValues(objValues)
                        dtb.Rows.Add(objValues)
                    End While
                End Using
            End Using
            Return New OracleDataReader(dtb)
        End Function

        ''' <summary>Oracle の SQL を SQLite の SQL に直す。</summary>
        Friend Shared Function fncSQLite変換(ByVal strSql As String) As String
            strSql = Regex.Replace(strSql, "\bNVL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
            strSql = Regex.Replace(strSql, "\bSYSDATE\b", "DATETIME('now','localtime')", RegexOptions.IgnoreCase)
            strSql = Regex.Replace(strSql, "\s+FROM\s+DUAL\b", " ", RegexOptions.IgnoreCase)

            ' 外部結合: 「AND X = B.COL(+)」を WHERE から外し、B の表を LEFT JOIN … ON に移す
            Dim lstOn As New Collections.Generic.List(Of String)
            Dim strAlias As String = ""
            ' Only conditions written as AND X = B.COL(+) are moved. The join is built for the
            ' alias of the last such match, and (+) written any other way reaches SQLite
            ' unchanged.
            strSql = Regex.Replace(strSql, "\s+AND\s+([\w\.]+)\s*=\s*(\w+)\.(\w+)\s*\(\+\)",
                Function(m As Match)
                    strAlias = m.Groups(2).Value
                    lstOn.Add(m.Groups(1).Value & " = " & strAlias & "." & m.Groups(3).Value)
                    Return ""
                End Function, RegexOptions.IgnoreCase)
            If lstOn.Count > 0 Then
                strSql = Regex.Replace(strSql, ",\s*(\w+)\s+" & strAlias & "\b",
                    " LEFT JOIN $1 " & strAlias & " ON " & String.Join(" AND ", lstOn) & " ", RegexOptions.IgnoreCase)
            End If
            Return strSql
        End Function
    End Class

    ''' <summary>読み終えた行を DataTableReader で返す (DataTableReader は継承できないため委譲)。</summary>
    Public Class OracleDataReader
        Inherits Common.DbDataReader

        Private ReadOnly mrdr As DataTableReader

        Public Sub New(ByVal dtb As DataTable)
            mrdr = New DataTableReader(dtb)
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mrdr.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mrdr.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mrdr.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mrdr.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return mrdr(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mrdr(name)
            End Get
        End Property
        Public Overrides Sub Close()
            mrdr.Close()
        End Sub
        Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
            Return mrdr.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(ByVal i As Integer) As Byte
            Return mrdr.GetByte(i)
        End Function
        Public Overrides Function GetBytes(ByVal i As Integer, ByVal o As Long, ByVal b() As Byte, ByVal bo As Integer, ByVal n As Integer) As Long
            Return mrdr.GetBytes(i, o, b, bo, n)
        End Function
        Public Overrides Function GetChar(ByVal i As Integer) As Char
            Return mrdr.GetChar(i)
        End Function
        Public Overrides Function GetChars(ByVal i As Integer, ByVal o As Long, ByVal c() As Char, ByVal co As Integer, ByVal n As Integer) As Long
            Return mrdr.GetChars(i, o, c, co, n)
        End Function
        Public Overrides Function GetDataTypeName(ByVal i As Integer) As String
            Return mrdr.GetDataTypeName(i)
        End Function
        Public Overrides Function GetDateTime(ByVal i As Integer) As Date
            Return mrdr.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
            Return mrdr.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(ByVal i As Integer) As Double
            Return mrdr.GetDouble(i)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return mrdr.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ByVal i As Integer) As Type
            Return mrdr.GetFieldType(i)
        End Function
        Public Overrides Function GetFloat(ByVal i As Integer) As Single
            Return mrdr.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(ByVal i As Integer) As Guid
            Return mrdr.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(ByVal i As Integer) As Short
            Return mrdr.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(ByVal i As Integer) As Integer
            Return mrdr.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(ByVal i As Integer) As Long
            Return mrdr.GetInt64(i)
        End Function
        Public Overrides Function GetName(ByVal i As Integer) As String
            Return mrdr.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return mrdr.GetOrdinal(name)
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return mrdr.GetSchemaTable()
        End Function
        Public Overrides Function GetString(ByVal i As Integer) As String
            Return mrdr.GetString(i)
        End Function
        Public Overrides Function GetValue(ByVal i As Integer) As Object
            Return mrdr.GetValue(i)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return mrdr.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
            Return mrdr.IsDBNull(i)
        End Function
        Public Overrides Function NextResult() As Boolean
            Return mrdr.NextResult()
        End Function
        Public Overrides Function Read() As Boolean
            Return mrdr.Read()
        End Function
    End Class

End Namespace
