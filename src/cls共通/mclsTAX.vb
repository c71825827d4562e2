Namespace cls共通

    ''' <summary>
    ''' 消費税計算: 税抜金額から税込金額を求める
    ''' </summary>
    Public Class mclsTAX

        Public mdecTAXOutData As Decimal    '税抜金額
        Public mintTAX As Integer           '税率 (%)
        Public mintInType As Integer        '端数処理 (TAXMF.HASU): 0 = 切捨て、1 = 四捨五入、2 = 切上げ
        Public mintInKeta As Integer        '小数桁数 (0 = 円単位)
        Public mdecTAXInData As Decimal     '税込金額

        ''' <summary>
        ''' mdecTAXOutData に mintTAX % の税を加え、小数 mintInKeta 桁に mintInType で丸めて mdecTAXInData に入れる
        ''' </summary>
        Public Sub subTAXIN()
            Dim decBai As Decimal = CDec(10 ^ mintInKeta)
            Dim decData As Decimal = (mdecTAXOutData + mdecTAXOutData * mintTAX / 100) * decBai

            Select Case mintInType
                Case 1  '四捨五入
                    decData = Math.Round(decData, MidpointRounding.AwayFromZero)
                Case 2  '切上げ
                    decData = Math.Ceiling(decData)
                Case Else   '切捨て
                    decData = Math.Truncate(decData)
            End Select
            mdecTAXInData = decData / decBai
        End Sub

    End Class

End Namespace
