Namespace cls共通

    ''' <summary>JAN コード管理: このプログラムでは作るだけで使わない</summary>
    Public Class mClsＪＡＮ管理
    End Class

End Namespace
