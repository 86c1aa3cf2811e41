'======================================================================================
'   Stand-in for GrapeCity ActiveReports, written for this project (not the product's code).
'   GrapeCity ActiveReports の代替（H7633DK 用に作成。mFrmRptPrint が使う分だけ）
'   ページの出力先：画面・プリンター（System.Drawing）とＰＤＦが同じページを描く
'======================================================================================
Option Strict Off
Option Explicit On

Namespace GrapeCity.ActiveReports.Extensibility

    ''' <summary>Page.Render の出力先（座標・大きさはインチ、左上原点、フォントはポイント）</summary>
    Public Interface IPageCanvas
        Sub DrawText(ByVal strText As String, ByVal objFont As Font, ByVal intAlign As StringAlignment, ByVal rect As RectangleF)
        Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
    End Interface

End Namespace
