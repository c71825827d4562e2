Namespace clsBUMON

    ''' <summary>
    ''' 部門マスタ: 部門の税区分を読む
    ''' </summary>
    Public Class mclsBUMON

        Public Structure BUMON項目
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mintURITAX As Integer    '売上税区分
            Public mintSIRTAX As Integer    '仕入税区分
        End Structure

        Public mcnnMate As OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' This single element is used both ways: the caller fills mintKAISYA and mintCD, and
        ''' fnc部門_get fills the two tax fields.
        ''' </summary>
        Public mudtBUMON(0) As BUMON項目

        ''' <summary>
        ''' mudtBUMON(0) の会社・部門コードで読む。見つかれば True
        ''' </summary>
        Public Function fnc部門_get() As Boolean
            Dim row As DataRow

            With mudtBUMON(0)
                ' NVL turns a null tax into 0, so CInt below never meets DBNull.
                row = cls共通.fnc行_get(mcnnMate,
                    "SELECT NVL(URITAX, 0) AS URITAX, NVL(SIRTAX, 0) AS SIRTAX FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD",
                    ":KAISYA", .mintKAISYA, ":CD", .mintCD)
                ' When there is no row, the tax fields keep their previous values and False is
                ' returned.
                If row Is Nothing Then Return False

                .mintURITAX = CInt(row("URITAX"))
                .mintSIRTAX = CInt(row("SIRTAX"))
            End With
            Return True
        End Function

    End Class

End Namespace
