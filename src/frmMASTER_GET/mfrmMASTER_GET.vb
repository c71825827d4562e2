Namespace frmMASTER_GET

    ''' <summary>
    ''' マスタ検索: このプログラムでは接続を持つだけ
    ''' </summary>
    Public Class mfrmMASTER_GET

        Public mcnnMate As OracleClient.OracleConnection

    End Class

End Namespace
