'======================================================================================
'   Stand-in for GrapeCity ActiveReports, written for this project (not the product's code).
'   GrapeCity ActiveReports の代替（H7633DK 用に作成。mFrmRptPrint が使う分だけ）
'   ＰＤＦ出力：ページを iTextSharp.LGPLv2.Core で書く。日本語は非埋込の CID フォント
'   （HeiseiKakuGo-W5, UniJIS-UCS2-H, Adobe-Japan1）なので pdftotext で文字が読める
'======================================================================================
Option Strict Off
Option Explicit On

Imports System.IO
Imports GrapeCity.ActiveReports.Extensibility
Imports itx = iTextSharp.text
Imports itp = iTextSharp.text.pdf

Namespace GrapeCity.ActiveReports.Export.Pdf

    ''' <summary>１ページ分のＰＤＦ出力先（インチ・左上原点をポイント・左下原点に直す）</summary>
    Public Class PdfPageCanvas
        Implements IPageCanvas

        Private Shared mobjFont As itp.BaseFont
        Private ReadOnly mobjContent As itp.PdfContentByte
        Private ReadOnly msngHeight As Single               ' 用紙の高さ（ポイント）

        Public Sub New(ByVal objContent As itp.PdfContentByte, ByVal sngPageHeight As Single)
            If mobjFont Is Nothing Then
                ' The font is always created non-embedded, whichever font the report asked for,
                ' whereas ActiveReports' PdfExport embeds the fonts it uses unless they are listed
                ' in its NeverEmbedFonts setting.
                mobjFont = itp.BaseFont.CreateFont("HeiseiKakuGo-W5", "UniJIS-UCS2-H", itp.BaseFont.NOT_EMBEDDED)
            End If
            mobjContent = objContent
            msngHeight = sngPageHeight * 72
            mobjContent.SetLineWidth(0.5F)
        End Sub

        Public Sub DrawText(ByVal strText As String, ByVal objFont As Font, ByVal intAlign As StringAlignment, ByVal rect As RectangleF) Implements IPageCanvas.DrawText
            Dim sngSize As Single = objFont.SizeInPoints
            Dim intPdfAlign As Integer
            Dim sngX As Single

            Select Case intAlign
                Case StringAlignment.Center
                    intPdfAlign = itp.PdfContentByte.ALIGN_CENTER
                    sngX = (rect.X + rect.Width / 2) * 72
                Case StringAlignment.Far
                    intPdfAlign = itp.PdfContentByte.ALIGN_RIGHT
                    sngX = rect.Right * 72
                Case Else
                    intPdfAlign = itp.PdfContentByte.ALIGN_LEFT
                    sngX = rect.X * 72
            End Select

            ' 枠の縦中央に文字の中心（ベースラインから 0.38em 上）を合わせる
            mobjContent.BeginText()
            ' Only the size of the requested font is used here. Its family and style (bold,
            ' italic) are dropped, so all PDF text comes out in the one shared face, whereas
            ' ActiveReports writes each text in its own font.
            mobjContent.SetFontAndSize(mobjFont, sngSize)
            mobjContent.ShowTextAligned(intPdfAlign, strText, sngX,
                                        msngHeight - (rect.Y + rect.Height / 2) * 72 - sngSize * 0.38F, 0)
            mobjContent.EndText()
        End Sub

        Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IPageCanvas.DrawLine
            mobjContent.MoveTo(x1 * 72, msngHeight - y1 * 72)
            mobjContent.LineTo(x2 * 72, msngHeight - y2 * 72)
            mobjContent.Stroke()
        End Sub

    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Export.Pdf.Section

    ''' <summary>ドキュメントの全ページをＰＤＦファイルに書く</summary>
    Public Class PdfExport

        Public Sub Export(ByVal objDocument As GrapeCity.ActiveReports.Document.SectionDocument, ByVal strFilePath As String)
            Using objStream As New FileStream(strFilePath, FileMode.Create)
                Dim objPdf As New itx.Document
                Dim objWriter As itp.PdfWriter = itp.PdfWriter.GetInstance(objPdf, objStream)
                Dim blnOpen As Boolean = False

                For Each objPage In objDocument.Pages
                    objPdf.SetPageSize(New itx.Rectangle(objPage.Width * 72, objPage.Height * 72))
                    If blnOpen Then
                        objPdf.NewPage()
                    Else
                        objPdf.Open()
                        blnOpen = True
                    End If
                    objPage.Render(New GrapeCity.ActiveReports.Export.Pdf.PdfPageCanvas(objWriter.DirectContent, objPage.Height))
                Next
                objPdf.Close()
            End Using
        End Sub

    End Class

End Namespace
