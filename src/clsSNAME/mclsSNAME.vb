Namespace clsSNAME

    ''' <summary>
    ''' その他名称マスタ: 名称一覧と設定値 (VALUE1) を読む
    ''' </summary>
    Public Class mclsSNAME

        Public Structure SNAME項目
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
        End Structure

        Public mcnnMate As OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintMain As Integer
        ''' <summary>
        ''' Only element 0 is used: the caller sets KAISYA, MAIN and SUB there before fncその他名_get,
        ''' which writes VALUE1 back into the same element.
        ''' </summary>
        Public mudtSNAME(0) As SNAME項目

        ''' <summary>
        ''' mintKaisya・mintMain の名称を dtb (列 CD, NM) に足す。DB エラーのときは False
        ''' </summary>
        Public Function fncSNAME_DataTable_Get_NM(ByVal dtb As DataTable) As Boolean
            ' Rows are appended to dtb and its existing rows are kept, so dtb must already have CD
            ' and NM columns; ORDER BY SUB adds them in ascending code order.
            Dim dtbSNAME As DataTable = cls共通.fncDataTable_get(mcnnMate,
                "SELECT SUB, NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN ORDER BY SUB",
                ":KAISYA", mintKaisya, ":MAIN", mintMain)
            ' Nothing means a DB error; an empty result still returns True with no rows added.
            If dtbSNAME Is Nothing Then Return False

            For Each row As DataRow In dtbSNAME.Rows
                Dim rowAdd As DataRow = dtb.NewRow
                rowAdd("CD") = CInt(row("SUB"))
                ' Concatenating with "" turns a null NM into an empty string.
                rowAdd("NM") = row("NM") & ""
                dtb.Rows.Add(rowAdd)
            Next
            Return True
        End Function

        ''' <summary>
        ''' mudtSNAME(0) の会社・MAIN・SUB の VALUE1 を読む。見つかれば True
        ''' </summary>
        Public Function fncその他名_get() As Boolean
            Dim row As DataRow

            With mudtSNAME(0)
                row = cls共通.fnc行_get(mcnnMate,
                    "SELECT NVL(VALUE1, 0) AS VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
                    ":KAISYA", .mintKAISYA, ":MAIN", .mintMAIN, ":SUB", .mlngSUB)
                ' When no row matches, mdecVALUE1 keeps whatever value it held before.
                If row Is Nothing Then Return False

                .mdecVALUE1 = CDec(row("VALUE1"))
            End With
            Return True
        End Function

    End Class

End Namespace
