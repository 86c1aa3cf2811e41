Option Strict Off
Imports System.Text.RegularExpressions
Imports System.Threading
Imports cls共通処理
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Extensibility

''' <summary>Report — preview (F5), print (F6), PDF (F7) of the store pages.</summary>
Public Module ReportTests

    ''' <summary>Collects the texts a report page draws, in drawing order, as "|a|b|…|".</summary>
    Private Class TextCanvas
        Implements IPageCanvas
        ''' <summary>
        ''' Starts with a bar so every drawn text sits between two bars, which lets checks such as
        ''' "|03月|" or "|103|" match a whole cell and not part of a longer one.
        ''' </summary>
        Public Text As String = "|"
        Public Sub DrawText(s As String, f As Drawing.Font, a As Drawing.StringAlignment, r As Drawing.RectangleF) Implements IPageCanvas.DrawText
            Text &= s & "|"
        End Sub
        Public Sub DrawLine(x1 As Single, y1 As Single, x2 As Single, y2 As Single) Implements IPageCanvas.DrawLine
        End Sub
    End Class

    ''' <summary>Store 1: 101 in 2026/01 1-10, 102 in 02 11-20; store 2: 103 in 03 21-end.</summary>
    Private Sub Orders()
        ' Days 5, 15 and 25 put the three orders in the first, second and third ten-day rows of
        ' their months; at 10 ordered, 4 received and 150 each, brand 101 gives 6 left, 40
        ' percent, and amounts 1,500, 600 and 900.
        Order(1, 101, 1, 20260105, 10, 4, 150)
        Order(1, 102, 1, 20260215, 5, 5, 200)
        Order(2, 103, 2, 20260325, 3, 0, 1000)
    End Sub

    Private Function Start() As Frmプリント範囲
        Dim dlg = OpenForm(Of Frmプリント範囲)()
        ' The start month the report months count from; the dates in Orders() fall in 2026/01 to
        ' 03.
        Run(Sub() dlg.txt年月From.Text = "2026/01")
        Return dlg
    End Function

    Private Function Footer(dlg As Frmプリント範囲) As String
        ' Reads the footer message on the UI thread; the report keys leave their outcome text
        ' there.
        Return Run(Function() dlg.CntFP.mcntFPstrMsg)
    End Function

    Private Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' Searches child controls at every depth and takes the first match, so a missing name
        ' throws.
        Return Run(Function() CType(f.Controls.Find(name, True)(0), T))
    End Function

    ''' <summary>What each page of the viewer's report draws.</summary>
    Private Function PageTexts(v As Viewer) As List(Of String)
        ' Each page is rendered onto a fresh TextCanvas on the UI thread, giving one bar-joined
        ' string per page, in page order.
        Return Run(Function() v.Document.Pages.Select(Function(p)
                                                           Dim c As New TextCanvas
                                                           p.Render(c)
                                                           Return c.Text
                                                       End Function).ToList())
    End Function

    ''' <summary>pdftotext -layout, blanks squeezed, ～ as 〜 (the export's font reads so); pages end in a form feed.</summary>
    Private Function PdfText(file As String) As String
        ' The trailing "-" sends the text to standard output, which is read to the end before
        ' WaitForExit so a full pipe cannot hold the tool up.
        Using p = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ' Form feeds are not in the squeezed set, so CheckPdf can still count them as page
            ' ends.
            Return Regex.Replace(s, "[ \r\n]+", " ").Replace("～", "〜")
        End Using
    End Function

    Private Sub Shows(text As String, where As String, ParamArray parts() As String)
        For Each s In parts
            Check(text.Contains(s), $"{where} shows {s}: {text}")
        Next
    End Sub

    ''' <summary>The two store pages of Orders() (only 店別 ticked), as pdftotext reads them.</summary>
    Private Sub CheckPdf(text As String)
        ' Two form feeds mean two pages: without the extra check boxes ticked, F6 and F7 give only
        ' the two store pages.
        Equal(2, text.Count(Function(c) c = vbFormFeed), "pages")
        ' pdftotext puts each row's quantities before its period and month and its amounts after,
        ' so these strings differ in order from the drawn page texts; store 1's total of 15
        ' ordered, 9 received, 6 left and 60 percent is 10+5, 4+5 and 9 of 15.
        Shows(text, "PDF", "発注入庫残集計", "店舗 00001 本店", "店舗 00002 駅前店", "アルファ", "ベータ", "ガンマ", "ブランド合計", "月 日 発注 入庫 残数 入庫率",
              "10 4 6 40 0 0 0 10 4 6 40 １〜１０ 01月 1,500 600 900 0 0 0 1,500 600 900", "15 9 6 60 合計 1,500 600 900 1,000 1,000 0 2,500 1,600 900",
              "3 0 3 3 0 3 ２１〜月末 3,000 0 3,000 3,000 0 3,000")
    End Sub

    <Test>
    Public Sub F5_previews_one_page_per_store_and_pages_through()
        Prepare()
        Orders()
        RunProgram(Sub()
                       Dim dlg = Start()
                       Run(Sub()
                               dlg.chk1_2.Checked = True
                               dlg.chk1_3.Checked = True
                           End Sub)
                       ' F5 opens the preview modally, so the key runs on its own thread while the
                       ' driver goes on to find the preview and its viewer.
                       Dim t = KeyNoWait(dlg, 5), rpt = OpenForm(Of H7633DK.mFrmRptPrint)(), v = Ctl(Of Viewer)(rpt, "Viewer1"), pages = PageTexts(v)
                       ' The two ticked boxes add pages 3 and 4 after the two store pages.
                       Equal(4, pages.Count, "pages")
                       Shows(pages(0), "page 1", "|店舗　00001　本店|", "|ブランド|101|アルファ|102|ベータ|ブランド合計|月|日|発注|入庫|残数|入庫率|",
                             "|2026年|01月|　１～１０|10|4|6|40|1,500|600|900|0|0|0|0|0|0|10|4|6|40|1,500|600|900|１１～２０|", "|03月|", "|２１～月末|",
                             "|合計|10|4|6|40|1,500|600|900|5|5|0|100|1,000|1,000|0|15|9|6|60|2,500|1,600|900|")
                       Shows(pages(1), "page 2", "|店舗　00002　駅前店|", "|103|ガンマ|ブランド合計|")
                       ' Page 3 sums both stores: 10+5+3 = 18 ordered, 4+5+0 = 9 received, 9 left,
                       ' 50 percent, and 1,500+1,000+3,000 = 5,500 ordered amount, 1,600 received,
                       ' 3,900 left.
                       Shows(pages(2), "page 3", "|店舗　99998　指定店合計|", "|18|9|9|50|5,500|1,600|3,900|")
                       Shows(pages(3), "page 4", "|店舗　99999　店舗合計|")
                       Dim prev = Ctl(Of Button)(rpt, "btn前頁"), nxt = Ctl(Of Button)(rpt, "btn次頁"), lbl = Ctl(Of Label)(rpt, "lblページ")
                       ' On the first page the back button is off and the next button on.
                       Equal("1 / 4|False|True", Run(Function() $"{lbl.Text}|{prev.Enabled}|{nxt.Enabled}"), "first page")
                       For i = 1 To 3
                           Run(Sub() nxt.PerformClick())
                       Next
                       Equal("4 / 4|4|True|False", Run(Function() $"{lbl.Text}|{v.CurrentPage}|{prev.Enabled}|{nxt.Enabled}"), "last page")
                       Run(Sub() prev.PerformClick())
                       Equal("3 / 4|3", Run(Function() $"{lbl.Text}|{v.CurrentPage}"), "back one page")
                       Run(Sub() Ctl(Of Button)(rpt, "btn閉じる").PerformClick())
                       ' The key thread ends only once the modal preview has closed.
                       Check(t.Join(10000), "closing the preview returns to the dialog")
                       ' F1 closes the dialog and ends the program, which lets RunProgram return.
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub F5_a_store_with_more_than_eight_brands_goes_on_over_a_second_page()
        Prepare()
        For m = 101 To 109
            If m > 103 Then Sql("INSERT INTO MAKER VALUES (@p0, @p1)", m, "銘柄" & m)
            ' Each of the nine brands gets one order of 1 at 1000 minus its code, so brand 109
            ' costs 891.
            Order(1, m, 1, 20260105, 1, 0, 1000 - m)    ' ranks follow the codes
        Next
        RunProgram(Sub()
                       Dim dlg = Start()
                       Dim t = KeyNoWait(dlg, 5), rpt = OpenForm(Of H7633DK.mFrmRptPrint)(), v = Ctl(Of Viewer)(rpt, "Viewer1"), pages = PageTexts(v)
                       ' Brands 101 to 108 fill page 1, and 109 with the brand total goes over to
                       ' page 2 under the same store heading.
                       Equal(2, pages.Count, "pages")
                       Shows(pages(0), "page 1", "|店舗　00001　本店|", "|ブランド|101|アルファ|", "|108|銘柄108|月|日|")
                       ' The total row holds brand 109's 1 ordered, 0 received, 1 left and 891
                       ' amounts, then the brand total of 9 ordered, 0 received and 9 left from
                       ' nine single orders.
                       Shows(pages(1), "page 2", "|店舗　00001　本店|", "|ブランド|109|銘柄109|ブランド合計|月|日|", "|合計|1|0|1|891|0|891|9|0|9|")
                       Run(Sub() rpt.Close())
                       Check(t.Join(10000), "preview closed")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub F6_prints_the_pages_to_the_printer_named_in_the_settings()
        Prepare(Sub(x) x.Element("Xmlプリンター").Value = "PDF")
        Orders()
        ' One second back so a file stamped within the same second as the start still counts,
        ' while PDFs from earlier runs are left out.
        Dim since = Date.Now.AddSeconds(-1)
        RunProgram(Sub()
                       Dim dlg = Start()
                       Key(dlg, 6)
                       Key(dlg, 1)
                   End Sub)
        Dim folder = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF"), text = ""
        For i = 1 To 100    ' the CUPS PDF printer writes its newest file there within seconds
            ' Takes the newest PDF written since the start; the folder may not exist until the
            ' printer first writes to it.
            Dim f = If(Directory.Exists(folder), New DirectoryInfo(folder).GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= since).OrderBy(Function(x) x.LastWriteTime).LastOrDefault(), Nothing)
            If f IsNot Nothing Then text = PdfText(f.FullName)
            ' The last store page carries 駅前店, so the loop waits for that page and re-reads a file
            ' still being written; after 100 tries of 200 ms it stops and CheckPdf fails on what
            ' was read.
            If text.Contains("駅前店") Then Exit For
            Thread.Sleep(200)
        Next
        CheckPdf(text)
    End Sub

    <Test>
    Public Sub F7_writes_the_pages_to_the_chosen_pdf_file()
        Prepare()
        Orders()
        Dim pdf = Path.Combine(Dir, "report.pdf")
        ' Removed first so the check below can only pass on a file this run wrote.
        File.Delete(pdf)
        RunProgram(Sub()
                       Dim dlg = Start()
                       Dim t = KeyNoWait(dlg, 7)
                       ' The footer is checked while the save dialog is still open.
                       WaitUntil(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm"), "the save dialog")
                       Equal("ＰＤＦ作成中です。", Footer(dlg), "footer while asking")
                       ' SaveAs returns the initial directory, a bar and the proposed name;
                       ' nothing before the bar means no initial directory is set.
                       Equal("|発注入庫残集計_H7633DK.PDF", SaveAs(pdf), "proposed name")
                       Check(t.Join(20000), "F7 finished")
                       Equal("ＰＤＦ出力中です。", Footer(dlg), "footer after choosing")
                       Key(dlg, 1)
                   End Sub)
        CheckPdf(PdfText(pdf))
    End Sub

    <Test>
    Public Sub F7_cancelled_or_without_pdf_name_writes_nothing_and_says_so()
        Prepare()
        Orders()
        Dim txt = Path.Combine(Dir, "report.txt")
        File.Delete(txt)
        RunProgram(Sub()
                       Dim dlg = Start()
                       Dim t = KeyNoWait(dlg, 7)
                       ' Cancelling the save dialog ends F7 with the cancel footer.
                       SaveAs(Nothing)
                       Check(t.Join(10000), "cancel ends F7")
                       Equal("出力を中止しました。", Footer(dlg), "footer on cancel")
                       t = KeyNoWait(dlg, 7)
                       ' A name without .pdf is refused with its own footer.
                       SaveAs(txt)
                       Check(t.Join(10000), "a name without .pdf ends F7")
                       Equal("ＰＤＦファイル名（.pdf）を指定してください。", Footer(dlg), "footer for a name without .pdf")
                       Key(dlg, 1)
                   End Sub)
        Check(Not File.Exists(txt), "no file written")
    End Sub

    <Test>
    Public Sub F5_F6_F7_without_data_say_so_and_open_nothing()
        Prepare()
        ' Dated 2026/04, outside the three months from 2026/01, so the range holds no data.
        Order(1, 101, 1, 20260405, 10, 4, 150)     ' the month after the three months
        RunProgram(Sub()
                       Dim dlg = Start()
                       For Each k In {5, 6, 7}
                           Dim t = KeyNoWait(dlg, k)
                           ' Each key answers with the same message, and its thread then ends
                           ' without a report window or save dialog.
                           Equal("該当するデータがありません。", Message(), "F" & k)
                           Check(t.Join(10000), "F" & k & " opens no report window or save dialog")
                       Next
                       Key(dlg, 1)
                   End Sub)
    End Sub

End Module
