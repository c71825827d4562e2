Namespace clsSIIRE

    ''' <summary>
    ''' 仕入先マスタ: このプログラムでは接続を持つだけ (名称の取得と担当者変更は範囲指定画面が自分の SQL で行う)
    ''' </summary>
    Public Class mclsSIIRE

        Public mcnnMate As OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

    End Class

End Namespace
