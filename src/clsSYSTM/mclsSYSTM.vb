Namespace clsSYSTM

    ''' <summary>
    ''' システムマスタ: 期首月と締日を読む
    ''' </summary>
    Public Class mclsSYSTM

        Public Structure SYSTM項目
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer    '期首月
            Public mintSIME As Integer      '締日 (31 以上 = 月末)
        End Structure

        Public mcnnMate As OracleClient.OracleConnection
        ''' <summary>
        ''' Element 0 carries the company key in and HAJIME and SIME out.
        ''' </summary>
        Public mudtSYSTM(0) As SYSTM項目

        Public Sub subシステム_Clear_All()
            ' This also resets mintKAISYA to 0, so set it again before fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>
        ''' mudtSYSTM(0) の会社で読む。見つかれば True
        ''' </summary>
        Public Function fncシステム_get() As Boolean
            Dim row As DataRow

            With mudtSYSTM(0)
                row = cls共通.fnc行_get(mcnnMate,
                    "SELECT NVL(HAJIME, 0) AS HAJIME, NVL(SIME, 0) AS SIME FROM SYSTM WHERE KAISYA = :KAISYA",
                    ":KAISYA", .mintKAISYA)
                ' When no row exists, HAJIME and SIME keep their previous values; null columns
                ' read as 0 through NVL.
                If row Is Nothing Then Return False

                .mintHAJIME = CInt(row("HAJIME"))
                .mintSIME = CInt(row("SIME"))
            End With
            Return True
        End Function

    End Class

End Namespace
