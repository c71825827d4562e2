'=========================================================
'  FORM_NAME = mFrmRptPrint (帳票表示・印字・ＰＤＦ)
'  gFrmプリント範囲_Out がキーごとに作成する。表示するのは F5 表示・F6 即印字・F7 ＰＤＦ だけで、
'  この３キーは Shown で無効 (Fkey = False) のため、MT0541 では作成されるだけの空のフォーム。
'=========================================================
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

End Class
