'======================================================================================
'   Stand-in for GrapeCity ActiveReports, written for this project (not the product's code).
'   GrapeCity ActiveReports の代替（H7633DK 用に作成。mFrmRptPrint が使う分だけ）
'   ドキュメント：ページ（文字・罫線）の並び、プリンターへの印刷
'======================================================================================
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports.Extensibility

Namespace GrapeCity.ActiveReports.Document

    ''' <summary>帳票ドキュメント：ページの並びと印刷</summary>
    Public Class SectionDocument

        ''' <summary>ページ（先頭が 1 ページ目）</summary>
        Public ReadOnly Property Pages As New List(Of Page)

        ''' <summary>印刷先のプリンター名（空白は既定のプリンター）</summary>
        Public Property PrinterName As String = ""

        '----------------------------------------------------------------------------------
        '   全ページをプリンターへ出力する（印刷中ダイアログは出さない）
        '----------------------------------------------------------------------------------
        Public Sub Print()
            Dim intPage As Integer = 0

            Using objPrint As New PrintDocument
                If PrinterName <> "" Then
                    objPrint.PrinterSettings.PrinterName = PrinterName
                End If
                objPrint.PrintController = New StandardPrintController
                objPrint.DefaultPageSettings.Landscape = (Pages(0).Width > Pages(0).Height)
                AddHandler objPrint.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        ' 用紙の左上を原点にポイント単位で描く
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        Pages(intPage).Render(New GraphicsCanvas(e.Graphics, 0, 0, 72))
                        intPage += 1
                        e.HasMorePages = (intPage < Pages.Count)
                    End Sub
                objPrint.Print()
            End Using
        End Sub

    End Class

    ''' <summary>１ページ分の描画内容（座標・大きさはインチ、左上原点）</summary>
    Public Class Page

        Private ReadOnly mlstItem As New List(Of Action(Of IPageCanvas))

        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single

        ''' <summary>以降の DrawText に使うフォント</summary>
        Public Property Font As Font = New Font(FontFamily.GenericSansSerif, 9)

        ''' <summary>以降の DrawText の横位置（Near 左寄せ Center 中央 Far 右寄せ）</summary>
        Public Property TextAlignment As StringAlignment = StringAlignment.Near

        Public Sub New(ByVal sngWidth As Single, ByVal sngHeight As Single)
            Width = sngWidth
            Height = sngHeight
        End Sub

        ''' <summary>文字を枠（x, y, 幅, 高さ）の縦中央に書く。枠からはみ出しても切らない</summary>
        Public Sub DrawText(ByVal strText As String, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Dim objFont As Font = Font
            Dim intAlign As StringAlignment = TextAlignment
            Dim rect As New RectangleF(x, y, w, h)
            mlstItem.Add(Sub(c) c.DrawText(strText, objFont, intAlign, rect))
        End Sub

        ''' <summary>罫線（細線）</summary>
        Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            mlstItem.Add(Sub(c) c.DrawLine(x1, y1, x2, y2))
        End Sub

        ''' <summary>描いた順に出力先へ送る（画面・プリンター・ＰＤＦ共通）</summary>
        Public Sub Render(ByVal objCanvas As IPageCanvas)
            For Each objItem In mlstItem
                objItem(objCanvas)
            Next
        End Sub

    End Class

    ''' <summary>System.Drawing への出力（ビューワー・プリンター）</summary>
    Friend Class GraphicsCanvas
        Implements IPageCanvas

        Private ReadOnly mobjGraphics As Graphics
        Private ReadOnly msngLeft As Single
        Private ReadOnly msngTop As Single
        Private ReadOnly msngScale As Single                ' １インチあたりの単位数
        Private ReadOnly mobjPen As Pen
        Private ReadOnly mdicFont As New Dictionary(Of Font, Font)
        Private ReadOnly mobjFormat As StringFormat

        Public Sub New(ByVal g As Graphics, ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngScale As Single)
            mobjGraphics = g
            msngLeft = sngLeft
            msngTop = sngTop
            msngScale = sngScale
            mobjPen = New Pen(Color.Black, sngScale * 0.5F / 72)          ' 0.5 ポイント
            mobjFormat = New StringFormat(StringFormat.GenericTypographic)
            mobjFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            mobjFormat.LineAlignment = StringAlignment.Center
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        End Sub

        Public Sub DrawText(ByVal strText As String, ByVal objFont As Font, ByVal intAlign As StringAlignment, ByVal rect As RectangleF) Implements IPageCanvas.DrawText
            Dim objScaled As Font = Nothing
            ' ポイント指定のフォントを出力先の単位に直す
            If Not mdicFont.TryGetValue(objFont, objScaled) Then
                objScaled = New Font(objFont.FontFamily, objFont.SizeInPoints / 72 * msngScale, objFont.Style, GraphicsUnit.World)
                mdicFont.Add(objFont, objScaled)
            End If
            mobjFormat.Alignment = intAlign
            mobjGraphics.DrawString(strText, objScaled, Brushes.Black,
                New RectangleF(msngLeft + rect.X * msngScale, msngTop + rect.Y * msngScale, rect.Width * msngScale, rect.Height * msngScale),
                mobjFormat)
        End Sub

        Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IPageCanvas.DrawLine
            mobjGraphics.DrawLine(mobjPen, msngLeft + x1 * msngScale, msngTop + y1 * msngScale,
                                  msngLeft + x2 * msngScale, msngTop + y2 * msngScale)
        End Sub

    End Class

End Namespace
