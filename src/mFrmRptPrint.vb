Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf.Section

'======================================================================================
'   帳票出力（gintPrintType 1 プレビュー 2 即印字 3 ＰＤＦ）
'   gdtbPrint（TENPO, PAGE, MONTH, GYO 順）を店舗・頁ごとに A4 横１ページへ割り付ける
'   　列：月・日、ブランド８枠（発注・入庫・残数・入庫率、上段 数量 下段 金額）
'   　行：旬（GYO 1～9）、月の小計、合計
'======================================================================================
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

#Region "画面部品"
    Friend pnl操作 As Panel
    Friend WithEvents btn前頁 As Button
    Friend WithEvents btn次頁 As Button
    Friend WithEvents btn閉じる As Button
    Friend lblページ As Label
    Friend Viewer1 As Viewer
#End Region

#Region "帳票レイアウト（インチ）"
    ''' <summary>
    ''' Every coordinate and size passed to Page.DrawText and Page.DrawLine in this form is in
    ''' inches, so 11.69 by 8.27 is the A4 sheet turned on its side.
    ''' </summary>
    Private Const cPAGE_W As Single = 11.69F            'A4 横
    Private Const cPAGE_H As Single = 8.27F
    Private Const cLEFT As Single = 0.25F               '左余白
    Private Const cTOP As Single = 1.05F                '表の上端
    Private Const cW_月 As Single = 0.4F
    Private Const cW_日 As Single = 0.5F
    Private Const cW_数 As Single = 0.352F              '発注・入庫・残数
    Private Const cW_率 As Single = 0.23F               '入庫率
    ''' <summary>
    ''' Each brand block is 0.352 × 3 + 0.23 = 1.286 inches wide. The eight blocks take 10.288
    ''' inches, and with 0.25 + 0.4 + 0.5 to their left the table's right edge lands at 11.438,
    ''' leaving about 0.25 inch on the right.
    ''' </summary>
    Private Const cW_ブランド As Single = cW_数 * 3 + cW_率
    Private Const cH_ブランド As Single = 0.32F         '見出し１段目（ブランド）
    Private Const cH_項目 As Single = 0.2F              '見出し２段目（発注・入庫…）
    ''' <summary>
    ''' Each detail row is split into two halves of 0.23 inch: quantities and rate go in the upper
    ''' half, amounts in the lower.
    ''' </summary>
    Private Const cH_行 As Single = 0.46F               '明細１行（上段 数量 下段 金額）
    Private Const cPAD As Single = 0.015F               '数字の右の空き
    Private Const cFONT_NAME As String = "Noto Sans CJK JP"
#End Region

    ''' <summary>
    ''' Created in Load, filled page by page by sub帳票作成, and then shown, printed or exported. The
    ''' preview buttons also read its page count.
    ''' </summary>
    Private mobjDocument As SectionDocument

    ''' <summary>
    ''' The fonts are created once and switched on the Page object as each block of text is drawn.
    ''' mfntKin also serves the second header row.
    ''' </summary>
    Private mfntTitle As New Font(cFONT_NAME, 14)
    Private mfntHead As New Font(cFONT_NAME, 9)
    Private mfntItem As New Font(cFONT_NAME, 6.5)
    Private mfntKin As New Font(cFONT_NAME, 5)

    ''' <summary>
    ''' The form builds its controls in code. Viewer1 is added before pnl操作 so that WinForms docks
    ''' the top panel first and the Fill viewer takes only the space below it.
    ''' </summary>
    Public Sub New()
        pnl操作 = New Panel With {.Name = "pnl操作", .Dock = DockStyle.Top, .Height = 36}
        btn前頁 = New Button With {.Name = "btn前頁", .Text = "前頁", .Location = New Point(8, 6), .Size = New Size(80, 24)}
        btn次頁 = New Button With {.Name = "btn次頁", .Text = "次頁", .Location = New Point(96, 6), .Size = New Size(80, 24)}
        lblページ = New Label With {.Name = "lblページ", .Location = New Point(190, 10), .AutoSize = True}
        btn閉じる = New Button With {.Name = "btn閉じる", .Text = "閉じる", .Location = New Point(300, 6), .Size = New Size(80, 24)}
        Viewer1 = New Viewer With {.Name = "Viewer1", .Dock = DockStyle.Fill}

        pnl操作.Controls.AddRange(New Control() {btn前頁, btn次頁, lblページ, btn閉じる})
        Me.Controls.Add(Viewer1)
        Me.Controls.Add(pnl操作)
        ' Esc closes the preview the same way the close button does.
        Me.CancelButton = btn閉じる
        Me.Text = gHeaderTitle
        Me.Font = New Font(cFONT_NAME, 9)
        Me.StartPosition = FormStartPosition.Manual
        Me.Bounds = Screen.PrimaryScreen.WorkingArea
    End Sub

    '============================================================================
    '　処理内容　：　帳票を作り、出力区分ごとに表示・印刷・ＰＤＦ出力する
    '　　　　　　：　即印字とＰＤＦは出力後にそのまま閉じる
    '============================================================================
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A fresh document is needed before sub帳票作成, because that routine only appends pages to
        ' mobjDocument.
        mobjDocument = New SectionDocument
        sub帳票作成()

        ' Any other value leaves the form open without giving the document to the viewer.
        Select Case gintPrintType
            Case 1  'プレビュー
                Viewer1.Document = mobjDocument
                subページ表示()

            Case 2  '即印字
                ' A printer name set at run time wins over the one from the ini file. If both are
                ' empty, PrinterName is left as the document has it.
                If gstrPrinterNm <> "" Then
                    mobjDocument.PrinterName = gstrPrinterNm
                ElseIf gstrIniプリンター <> "" Then
                    mobjDocument.PrinterName = gstrIniプリンター
                End If
                mobjDocument.Print()
                ' Closing inside Load means that in modes 2 and 3 the form is never left for the
                ' user.
                Me.Close()

            Case 3  'ＰＤＦ
                Dim objPdf As New PdfExport
                ' The PDF is written to whatever path is currently held in
                ' gobjCommDB.mstrCSV_Write_File_Name.
                objPdf.Export(mobjDocument, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select

    End Sub

#Region "プレビュー操作"
    Private Sub btn前頁_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn前頁.Click
        ' The page number cannot leave 1..page count, because subページ表示 disables each button at its
        ' end of the range.
        Viewer1.CurrentPage -= 1
        subページ表示()
    End Sub

    Private Sub btn次頁_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn次頁.Click
        Viewer1.CurrentPage += 1
        subページ表示()
    End Sub

    Private Sub btn閉じる_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub

    '   頁表示（n / 全頁数）と前頁・次頁の可否
    Private Sub subページ表示()
        lblページ.Text = Viewer1.CurrentPage & " / " & mobjDocument.Pages.Count
        btn前頁.Enabled = (Viewer1.CurrentPage > 1)
        btn次頁.Enabled = (Viewer1.CurrentPage < mobjDocument.Pages.Count)
    End Sub
#End Region

#Region "帳票作成"
    '============================================================================
    '　処理内容　：　gdtbPrint を店舗・頁の切れ目でページに分けて描く
    '============================================================================
    Private Sub sub帳票作成()
        Dim drwP As DataRow
        Dim drwHead As DataRow = Nothing
        Dim objPage As Page = Nothing
        Dim intGyo As Integer = 0
        Dim intMonth As Integer = 0

        ' The page break only compares each row with the first row of the current page. The rows
        ' must therefore arrive grouped by TENPO and PAGE, or the same store page would be split
        ' across several sheets. For example, rows 1/1, 1/1, 1/2 give two pages.
        For Each drwP In gdtbPrint.Rows
            ' 店舗か頁が変われば新しいページ（ブランド欄はその頁の先頭行にある）
            If drwHead Is Nothing OrElse CInt(drwP("TENPO")) <> CInt(drwHead("TENPO")) _
                                  OrElse CInt(drwP("PAGE")) <> CInt(drwHead("PAGE")) Then
                ' The first row of each page is kept as drwHead, and every later row on that page
                ' takes its brand flags, codes and names from it.
                drwHead = drwP
                objPage = New Page(cPAGE_W, cPAGE_H)
                mobjDocument.Pages.Add(objPage)
                subページ見出し(objPage, drwHead, mobjDocument.Pages.Count)
                intGyo = 0
                intMonth = 0
            End If

            ' intGyo is a zero-based row position on the page. Because intMonth is reset to 0 at
            ' each page start, the first row of every page prints its month.
            sub明細行(objPage, drwHead, drwP, intGyo, (CInt(drwP("MONTH")) <> intMonth))
            intMonth = CInt(drwP("MONTH"))
            intGyo += 1
        Next

    End Sub

    '============================================================================
    '　処理内容　：　ページ見出し（タイトル・店舗・日付・頁）と表の見出し２段
    '============================================================================
    Private Sub subページ見出し(ByVal objPage As Page, ByVal drwHead As DataRow, ByVal intPage As Integer)
        Dim intTenpo As Integer = CInt(drwHead("TENPO"))
        Dim strTenpoNm As String
        Dim sngX As Single
        Dim sngY As Single
        ' 1.05 + 0.32 + 0.2 + 0.46 × 13 = 7.55 inches. Vertical rules always run down to a 13-row
        ' table, whatever number of rows the page actually has.
        Dim sngBottom As Single = cTOP + cH_ブランド + cH_項目 + cH_行 * 13
        Dim intI As Integer
        Dim strNo As String

        ' The codes 99998 and 99999 get fixed total labels. Every other code is looked up by
        ' gFnc店舗名称取得.
        Select Case intTenpo
            Case 99998
                strTenpoNm = "指定店合計"
            Case 99999
                strTenpoNm = "店舗合計"
            Case Else
                strTenpoNm = gFnc店舗名称取得(intTenpo)
        End Select

        With objPage
            .Font = mfntTitle
            .TextAlignment = StringAlignment.Center
            .DrawText(gHeaderTitle, 0, 0.3F, cPAGE_W, 0.35F)

            .Font = mfntHead
            .TextAlignment = StringAlignment.Near
            .DrawText("店舗　" & Format(intTenpo, "00000") & "　" & strTenpoNm, cLEFT, 0.75F, 5, 0.22F)
            .TextAlignment = StringAlignment.Far
            ' Both texts are right-aligned in a 3-inch box that ends at the right margin. The time
            ' keeps only its first digits, so for example 93015 \ 100 = 930 is shown as 09:30.
            .DrawText(Format(gintSTART_Date, "0000/00/00") & " " & Format(gintSTART_Time \ 100, "00:00"), cPAGE_W - cLEFT - 3, 0.45F, 3, 0.22F)
            .DrawText("P." & intPage, cPAGE_W - cLEFT - 3, 0.75F, 3, 0.22F)

            ' 見出し１段目：左に「ブランド」、各枠にコード（小計コードは 0 で出さない）と名称
            .Font = mfntItem
            .TextAlignment = StringAlignment.Center
            ' All header captions come from element 1 of gudt帳票ヘッダー項目Data. The brand caption spans
            ' both the month and day columns.
            .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm3, cLEFT, cTOP, cW_月 + cW_日, cH_ブランド)
            sngX = cLEFT + cW_月 + cW_日
            For intI = 1 To 8
                strNo = Format(intI, "00")
                ' Only slots whose flag is 1 get captions, but sngX still advances for every slot,
                ' so each brand keeps a fixed column position on the sheet.
                If CInt(drwHead("FLAG_" & strNo)) = 1 Then
                    If CInt(drwHead("MAKER_" & strNo)) <> 0 Then
                        .DrawText(CStr(drwHead("MAKER_" & strNo)), sngX, cTOP, cW_ブランド, cH_ブランド / 2)
                    End If
                    .DrawText(CStr(drwHead("MNM_" & strNo)), sngX, cTOP + cH_ブランド / 2, cW_ブランド, cH_ブランド / 2)
                End If
                sngX += cW_ブランド
            Next

            ' 見出し２段目：月・日、各枠の発注・入庫・残数・入庫率
            sngY = cTOP + cH_ブランド
            .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm1, cLEFT, sngY, cW_月, cH_項目)
            .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm2, cLEFT + cW_月, sngY, cW_日, cH_項目)
            sngX = cLEFT + cW_月 + cW_日
            ' The four per-brand column captions use the small font to fit the 0.352-inch and
            ' 0.23-inch widths.
            .Font = mfntKin
            For intI = 1 To 8
                .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm4, sngX, sngY, cW_数, cH_項目)
                .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm5, sngX + cW_数, sngY, cW_数, cH_項目)
                .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm6, sngX + cW_数 * 2, sngY, cW_数, cH_項目)
                .DrawText(gudt帳票ヘッダー項目Data(1).mstrHeaderNm7, sngX + cW_数 * 3, sngY, cW_率, cH_項目)
                sngX += cW_ブランド
            Next

            ' 縦罫：外枠・月・日・ブランド枠（項目の区切りは見出し２段目から下）
            sngX = cLEFT
            ' The outer left rule runs the full height. The month/day divider starts at the second
            ' header row because the first header row spans both columns.
            .DrawLine(sngX, cTOP, sngX, sngBottom)
            sngX += cW_月
            .DrawLine(sngX, cTOP + cH_ブランド, sngX, sngBottom)
            sngX += cW_日
            For intI = 1 To 8
                .DrawLine(sngX, cTOP, sngX, sngBottom)
                ' The dividers inside a brand block also start at sngY, so each brand name in the
                ' first header row spans its four columns.
                .DrawLine(sngX + cW_数, sngY, sngX + cW_数, sngBottom)
                .DrawLine(sngX + cW_数 * 2, sngY, sngX + cW_数 * 2, sngBottom)
                .DrawLine(sngX + cW_数 * 3, sngY, sngX + cW_数 * 3, sngBottom)
                sngX += cW_ブランド
            Next
            ' After the loop, sngX is the table's right edge, and the horizontal rules below reuse
            ' it.
            .DrawLine(sngX, cTOP, sngX, sngBottom)

            ' 横罫：表の上端と見出しの区切り
            .DrawLine(cLEFT, cTOP, sngX, cTOP)
            ' Only the header rules are drawn here. The line under each detail row is drawn by
            ' sub明細行.
            .DrawLine(cLEFT, sngY, sngX, sngY)
            .DrawLine(cLEFT, sngY + cH_項目, sngX, sngY + cH_項目)
        End With

    End Sub

    '============================================================================
    '　処理内容　：　明細１行（intGyo 行目）。月はその月の先頭行に出す（合計行は出さない）
    '============================================================================
    Private Sub sub明細行(ByVal objPage As Page, ByVal drwHead As DataRow, ByVal drwP As DataRow,
                         ByVal intGyo As Integer, ByVal blnMonth As Boolean)
        ' Row 0 starts at 1.05 + 0.52 = 1.57 inches and row 12 ends at 7.55, matching sngBottom.
        ' Rows from intGyo 13 on fall below where the vertical rules stop.
        Dim sngY As Single = cTOP + cH_ブランド + cH_項目 + cH_行 * intGyo
        Dim sngH As Single = cH_行 / 2
        Dim sngX As Single
        ' The year part is taken with \ 100 and the month part with Mod 100. The value 999999
        ' marks the row that gets no month text.
        Dim intMonth As Integer = CInt(drwP("MONTH"))
        Dim intI As Integer
        Dim strNo As String
        Dim decHKOSU As Decimal
        Dim decSKOSU As Decimal

        With objPage
            .Font = mfntItem
            .TextAlignment = StringAlignment.Center
            If blnMonth And intMonth <> 999999 Then
                .DrawText(Format(intMonth \ 100, "0000") & "年", cLEFT, sngY, cW_月, sngH)
                .DrawText(Format(intMonth Mod 100, "00") & "月", cLEFT, sngY + sngH, cW_月, sngH)
            End If
            ' The NAME text is centred over the full row height in the day column.
            .DrawText(CStr(drwP("NAME")), cLEFT + cW_月, sngY, cW_日, cH_行)

            sngX = cLEFT + cW_月 + cW_日
            For intI = 1 To 8
                strNo = Format(intI, "00")
                If CInt(drwHead("FLAG_" & strNo)) = 1 Then
                    decHKOSU = CDec(drwP("HKOSU_" & strNo))
                    decSKOSU = CDec(drwP("SKOSU_" & strNo))

                    ' 上段：数量と入庫率
                    .Font = mfntItem
                    .TextAlignment = StringAlignment.Far
                    .DrawText(Format(decHKOSU, "#,##0"), sngX, sngY, cW_数 - cPAD, sngH)
                    .DrawText(Format(decSKOSU, "#,##0"), sngX + cW_数, sngY, cW_数 - cPAD, sngH)
                    .DrawText(Format(CDec(drwP("ZKOSU_" & strNo)), "#,##0"), sngX + cW_数 * 2, sngY, cW_数 - cPAD, sngH)
                    ' The rate is drawn only when both quantities are positive, which also avoids
                    ' dividing by zero. Fix truncates, so 7 received of 9 ordered gives 77.7… and
                    ' prints 77.
                    If decSKOSU > 0 And decHKOSU > 0 Then
                        .DrawText(Format(Fix(decSKOSU / decHKOSU * 100), "0"), sngX + cW_数 * 3, sngY, cW_率 - cPAD, sngH)
                    End If

                    ' 下段：金額
                    .Font = mfntKin
                    ' The lower half carries only the three amounts. The rate column stays empty
                    ' there.
                    .DrawText(Format(CDec(drwP("HUKEI_" & strNo)), "#,##0"), sngX, sngY + sngH, cW_数 - cPAD, sngH)
                    .DrawText(Format(CDec(drwP("SUKEI_" & strNo)), "#,##0"), sngX + cW_数, sngY + sngH, cW_数 - cPAD, sngH)
                    .DrawText(Format(CDec(drwP("ZUKEI_" & strNo)), "#,##0"), sngX + cW_数 * 2, sngY + sngH, cW_数 - cPAD, sngH)
                End If
                sngX += cW_ブランド
            Next

            ' 行の下罫（月欄は月の小計行と合計行の下だけ引く）
            .DrawLine(cLEFT + cW_月, sngY + cH_行, sngX, sngY + cH_行)
            ' Rows that are not GYO 99 leave the month column open beneath them, so the rows of
            ' one month share a single unbroken month cell.
            If CInt(drwP("GYO")) = 99 Then
                .DrawLine(cLEFT, sngY + cH_行, cLEFT + cW_月, sngY + cH_行)
            End If
        End With

    End Sub
#End Region

End Class
