'======================================================================================
'   Stand-in for GrapeCity ActiveReports, written for this project (not the product's code).
'   GrapeCity ActiveReports の代替（H7633DK 用に作成。mFrmRptPrint が使う分だけ）
'   ビューワー：ドキュメントの１ページを枠いっぱいに表示する
'======================================================================================
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports.Document

Namespace GrapeCity.ActiveReports

    ''' <summary>プレビュー用ビューワー（CurrentPage のページを表示）</summary>
    Public Class Viewer
        Inherits System.Windows.Forms.Control

        Private mobjDocument As SectionDocument
        Private mintCurrentPage As Integer

        Public Sub New()
            Me.DoubleBuffered = True
            Me.ResizeRedraw = True
            Me.BackColor = Color.DimGray
        End Sub

        ''' <summary>表示するドキュメント（設定すると 1 ページ目を表示）</summary>
        Public Property Document As SectionDocument
            Get
                Return mobjDocument
            End Get
            Set(ByVal value As SectionDocument)
                mobjDocument = value
                mintCurrentPage = If(value Is Nothing OrElse value.Pages.Count = 0, 0, 1)
                Invalidate()
            End Set
        End Property

        ''' <summary>表示中のページ番号（1 から）</summary>
        Public Property CurrentPage As Integer
            Get
                Return mintCurrentPage
            End Get
            Set(ByVal value As Integer)
                mintCurrentPage = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Only the current page is painted, scaled to fit, with no scrolling or zoom, and the
        ''' control has no toolbar. The ActiveReports Viewer brings its own toolbar for paging,
        ''' zooming and printing.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim objPage As Page
            Dim sngScale As Single
            Dim sngLeft As Single
            Dim sngTop As Single

            MyBase.OnPaint(e)
            If mintCurrentPage < 1 Then Exit Sub
            objPage = mobjDocument.Pages(mintCurrentPage - 1)

            ' 余白 10 ピクセルを残して用紙全体が収まる倍率
            sngScale = Math.Min((ClientSize.Width - 20) / objPage.Width, (ClientSize.Height - 20) / objPage.Height)
            If sngScale <= 0 Then Exit Sub
            sngLeft = (ClientSize.Width - objPage.Width * sngScale) / 2
            sngTop = 10

            e.Graphics.FillRectangle(Brushes.White, sngLeft, sngTop, objPage.Width * sngScale, objPage.Height * sngScale)
            objPage.Render(New GraphicsCanvas(e.Graphics, sngLeft, sngTop, sngScale))
        End Sub

    End Class

End Namespace
