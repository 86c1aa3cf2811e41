Option Strict Off
Option Explicit On

'======================================================================================
'   帳票出力（gintPrintType 1 プレビュー 2 即印字 3 ＰＤＦ）  ※骨組み：helper が実装する
'======================================================================================
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form
End Class
