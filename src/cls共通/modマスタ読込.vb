Namespace cls共通

    ''' <summary>
    ''' マスタクラス共通の読込処理
    ''' </summary>
    Friend Module modマスタ読込

        ''' <summary>
        ''' SQL を実行して結果を返す。objPara は「:名前, 値」の組の並び。DB エラーのときは Nothing
        ''' </summary>
        Friend Function fncDataTable_get(ByVal cnn As OracleClient.OracleConnection, ByVal strSql As String, ByVal ParamArray objPara() As Object) As DataTable
            ' The Oracle exception is caught only around ExecuteReader, so a failure there, such
            ' as a closed connection, is also returned as Nothing.
            Dim objCmd As New OracleClient.OracleCommand(strSql, cnn)
            Dim dtb As New DataTable

            ' objPara is read in pairs of name and value. An odd count overruns the array here,
            ' outside the Try.
            For intCnt As Integer = 0 To objPara.Length - 1 Step 2
                objCmd.Parameters.AddWithValue(objPara(intCnt), objPara(intCnt + 1))
            Next
            Try
                ' Every exception becomes Nothing, so callers cannot tell the kind of error apart.
                dtb.Load(objCmd.ExecuteReader)
            Catch ex As Exception
                Return Nothing
            End Try
            Return dtb
        End Function

        ''' <summary>
        ''' SQL の最初の行を返す。行が無いか DB エラーのときは Nothing
        ''' </summary>
        Friend Function fnc行_get(ByVal cnn As OracleClient.OracleConnection, ByVal strSql As String, ByVal ParamArray objPara() As Object) As DataRow
            ' objPara is passed on as the ParamArray array itself, not wrapped as a single
            ' element.
            Dim dtb As DataTable = fncDataTable_get(cnn, strSql, objPara)

            ' A DB error and an empty result both give Nothing, so the master classes treat both
            ' as not found.
            If dtb Is Nothing OrElse dtb.Rows.Count = 0 Then
                Return Nothing
            End If
            Return dtb.Rows(0)
        End Function

    End Module

End Namespace
