Namespace Frmプリント範囲

    '選択画面の結果 (項目 Flag 10/11 の選択リスト)。mFrmMT0541 が読む項目だけを持つ。
    Public Class mFrm店舗選択
        ''' <summary>
        ''' Each selection class pairs a Max count with an array of rows. The SEL flag marks a
        ''' chosen row, and intCd holds its code.
        ''' </summary>
        Public Structure TENPO_SET
            Public blnTSEL As Boolean
            Public intCd As Integer
        End Structure
        ''' <summary>
        ''' Max is kept as a separate field from the array. No code in these classes keeps the two
        ''' in step.
        ''' </summary>
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As TENPO_SET
    End Class

    Public Class mFrm部門選択
        Public Structure BUMON_SET
            Public blnBSEL As Boolean
            Public intCd As Integer
        End Structure
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As BUMON_SET
    End Class

    ''' <summary>仕入先・メーカー・季節の選択で共通の 1 行</summary>
    Public Structure 選択_SET
        ''' <summary>
        ''' This structure is shared by the 仕入先, メーカー and 季節 classes, so a change to it affects all
        ''' three.
        ''' </summary>
        Public blnSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Class mFrm仕入選択
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As 選択_SET
    End Class

    Public Class mFrmメーカー選択
        Public mintmaker_Max As Integer
        Public mudtmaker_SET() As 選択_SET
    End Class

    Public Class mFrm季節選択
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET() As 選択_SET
    End Class

End Namespace
