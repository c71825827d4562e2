Namespace clsTANAKAN_SUB

    ''' <summary>
    ''' 棚卸管理の受け渡し (MT0223 向け)。受け渡し先の表はこのプログラムのデータベースに無く、
    ''' 呼び出し元の FncTANAKAN_SUB_Syori もどこからも呼ばれないため、受け取るだけで何もしない
    ''' </summary>
    Public Class mclsTANAKAN_SUB

        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintTNMTNO As Integer    '端末番号

        ''' <summary>
        ''' 商品一覧 dtb を MT0223 に渡す (渡し先が無いので常に True)
        ''' </summary>
        Public Function FncTANAKAN_SET_MT0223_Go(ByVal dtb As DataTable) As Boolean
            Return True
        End Function

    End Class

End Namespace
