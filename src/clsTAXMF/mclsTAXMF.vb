Namespace clsTAXMF

    ''' <summary>
    ''' 税マスタ: 税率と端数処理を読む
    ''' </summary>
    Public Class mclsTAXMF

        Public Structure TAXMF項目
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mdecRITU1 As Decimal     '税率(含) %
            Public mdecRITU2 As Decimal     '税率(抜) %
            Public mintHASU As Integer      '端数処理: 0 = 切捨て、1 = 四捨五入、2 = 切上げ
        End Structure

        Public mcnnMate As OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Only element 0 is used: KAISYA and CD are set there before fnc税_get, and the rates and
        ''' HASU are written back into the same element.
        ''' </summary>
        Public mudtTAXMF(0) As TAXMF項目

        ''' <summary>
        ''' mudtTAXMF(0) の会社・税コードで読む。見つかれば True
        ''' </summary>
        Public Function fnc税_get() As Boolean
            Dim row As DataRow

            With mudtTAXMF(0)
                row = cls共通.fnc行_get(mcnnMate,
                    "SELECT NVL(RITU1, 0) AS RITU1, NVL(RITU2, 0) AS RITU2, NVL(HASU, 0) AS HASU FROM TAXMF WHERE KAISYA = :KAISYA AND CD = :CD",
                    ":KAISYA", .mintKAISYA, ":CD", .mintCD)
                ' When no row matches, the rates and HASU keep their previous values.
                If row Is Nothing Then Return False

                .mdecRITU1 = CDec(row("RITU1"))
                .mdecRITU2 = CDec(row("RITU2"))
                ' A null HASU reads as 0, which means truncation. mclsTAX.subTAXIN also truncates
                ' for any value other than 1 or 2.
                .mintHASU = CInt(row("HASU"))
            End With
            Return True
        End Function

    End Class

End Namespace
