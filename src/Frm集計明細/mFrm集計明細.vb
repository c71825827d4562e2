Namespace Frm集計明細

    ''' <summary>
    ''' 集計明細: このプログラムでは抽出条件の受け渡しに使うだけ
    ''' </summary>
    Public Class mFrm集計明細

        ''' <summary>
        ''' blnWhereFlag marks that the condition applies. lngFrom and lngTo are its bounds.
        ''' </summary>
        Public Structure 基本項目
            Public blnWhereFlag As Boolean  '条件あり
            Public lngFrom As Long
            Public lngTo As Long
        End Structure
        Public Structure 明細項目
            Public intCd As Integer
        End Structure
        Public Structure 取得項目
            Public intCd As Integer
        End Structure
        Public Structure ソート項目
            Public intCd As Integer
        End Structure

        Public gcnnMate As OracleClient.OracleConnection
        ''' <summary>
        ''' Length is 30 with index 0 unused. subPara_new rebuilds it, so each flag goes back to
        ''' False and each bound to 0.
        ''' </summary>
        Public gPara基本(29) As 基本項目     '1～29 を使う
        ''' <summary>
        ''' The 品番 range is kept as text, separate from the Long bounds in gPara基本. "" means no
        ''' bound was set.
        ''' </summary>
        Public gstrHINBANFrom As String = ""
        Public gstrHINBANTo As String = ""

        '個別指定のコード一覧と件数、個別指定フラグ
        Public mudtTENPO_SET(-1) As Integer
        ''' <summary>
        ''' A bound of -1 gives empty arrays of length 0, not Nothing, so they can be looped over
        ''' without a Nothing check. Each has a matching Free_MAX count and Free flag below.
        ''' </summary>
        Public mudtBUMON_SET(-1) As Integer
        Public mudtSIIRE_SET(-1) As Integer
        Public mudtMAKER_SET(-1) As Integer
        Public mudtKISETU_SET(-1) As Integer
        Public mintTENPO_Free_MAX As Integer
        Public mintBUMON_Free_MAX As Integer
        Public mintSIIRE_Free_MAX As Integer
        Public mintMAKER_Free_MAX As Integer
        Public mintKISETU_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mblnBumonFree As Boolean
        Public mblnSiireFree As Boolean
        Public mblnMakerFree As Boolean
        Public mblnKisetuFree As Boolean

        Public gudtOutTable_1 As New DataTable

        ''' <summary>
        ''' 条件をすべて消す
        ''' </summary>
        Public Sub subPara_new()
            ' ReDim without Preserve makes a fresh array of default structures, clearing every
            ' condition in one step.
            ReDim gPara基本(29)
            gstrHINBANFrom = ""
            gstrHINBANTo = ""
            ' The code lists go back to empty arrays rather than Nothing, the same state as after
            ' construction.
            ReDim mudtTENPO_SET(-1)
            ReDim mudtBUMON_SET(-1)
            ReDim mudtSIIRE_SET(-1)
            ReDim mudtMAKER_SET(-1)
            ReDim mudtKISETU_SET(-1)
            mintTENPO_Free_MAX = 0
            mintBUMON_Free_MAX = 0
            mintSIIRE_Free_MAX = 0
            mintMAKER_Free_MAX = 0
            mintKISETU_Free_MAX = 0
            mblnTenpoFree = False
            mblnBumonFree = False
            mblnSiireFree = False
            mblnMakerFree = False
            mblnKisetuFree = False
        End Sub

    End Class

End Namespace
