Option Strict Off
Imports cls共通処理

''' <summary>Aggregation and CSV output (F8).</summary>
Public Module CsvTests

    ''' <summary>
    ''' Fixed folder under the system temp path; NewFile creates it and deletes single files in it,
    ''' never the whole folder.
    ''' </summary>
    ReadOnly OutDir As String = Path.Combine(Path.GetTempPath(), "h7633dk_csv")

    ''' <summary>Order lines of January to March 2026 and one of April, which lies outside.</summary>
    Private Sub ThreeMonths()
        ' Order's arguments read as store, brand, season, order date, ordered quantity, received
        ' quantity and unit price, as the expected figures bear out: 10 ordered at 150 with 4
        ' received gives 1500, 600, rate 40, and 6 left worth 900.
        Order(1, 101, 1, 20260105, 10, 4, 150)
        Order(1, 101, 1, 20260215, 5, 5, 150)
        Order(1, 102, 2, 20260325, 20, 0, 100)
        Order(2, 103, 1, 20260111, 3, 1, 1000)
        ' With 2026/01 as the start, the window is January to March, so this April 1 line must
        ' appear in no sum.
        Order(1, 101, 1, 20260401, 99, 0, 150)
    End Sub

    ''' <summary>The dialog, with 未入庫 2026/01 and the given 順位指定.</summary>
    Private Function Dialog(rank As String) As Frmプリント範囲
        Dim dlg = OpenForm(Of Frmプリント範囲)()
        ' Waits until the load has filled in the current month, so the values typed next go in
        ' after the form's own default.
        WaitUntil(Function() dlg.txt年月From.Text <> "", "this month shown")
        Run(Sub()
                dlg.txt年月From.Text = "2026/01"
                dlg.txt委託From.Text = rank
            End Sub)
        Return dlg
    End Function

    ''' <summary>A path in a fresh output folder.</summary>
    Private Function NewFile(name As String) As String
        Dim file = Path.Combine(OutDir, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' File.Delete does not throw for a missing file; deleting first ensures that what is read
        ' back was written by this run.
        IO.File.Delete(file)
        Return file
    End Function

    ''' <summary>F8 in the dialog of Dialog(rank), after setup has worked it; saves as name and returns the lines written.</summary>
    Private Function ExportCsv(name As String, rank As String, Optional setup As Action(Of Frmプリント範囲) = Nothing) As String()
        Dim file = NewFile(name)
        RunProgram(Sub()
                       Dim dlg = Dialog(rank)
                       If setup IsNot Nothing Then setup(dlg)
                       ' KeyNoWait, because F8 opens the save dialog that SaveAs then answers; the
                       ' message text shows that writing has finished, and key 1 ends the run as
                       ' in every test here.
                       KeyNoWait(dlg, 8)
                       SaveAs(file)
                       WaitUntil(Function() dlg.CntFP.mcntFPstrMsg = "ＣＳＶ出力が終了しました。", "message 27")
                       Key(dlg, 1)
                   End Sub)
        ' Read with SJIS and split on CRLF, so a final CRLF leaves an empty last element.
        Return IO.File.ReadAllText(file, SJIS).Split({vbCrLf}, StringSplitOptions.None)
    End Function

    ''' <summary>Store, brand and name of each data line (lines after the three header lines).</summary>
    Private Function DataKeys(lines As String()) As String
        Return String.Join(" ", lines.Skip(6).Where(Function(l) l <> "").Select(Function(l) String.Join("/", l.Split(","c).Take(4))))
    End Function

    <Test>
    Public Sub F8_writes_the_periods_ranks_and_totals()
        Prepare()
        ThreeMonths()
        Dim lines = ExportCsv("f8.csv", "1", Sub(dlg) Run(Sub()
                                                              dlg.chk1_2.Checked = True
                                                              dlg.chk1_3.Checked = True
                                                          End Sub))
        Equal("発注入庫残集計(H7633DK)", lines(0), "title")
        Equal("未入庫 :,2026/01", lines(2), "condition line")
        ' 95 commas = 4 key fields plus 13 blocks of the 7 values named in the column heading,
        ' each value followed by a comma, the last one included.
        Equal(95, lines(3).Split(","c).Length - 1, "fields of the month line")
        Check(lines(3).StartsWith(",,,月,2026年01月,") AndAlso lines(3).Contains(",2026年03月,"), "months: " & lines(3))
        Check(lines(5).StartsWith("店舗,店舗名称,ブランド,ブランド名称,発注(数量),発注(金額),入庫(数量),入庫(金額),入庫率,残数(数量),残数(金額),"), lines(5))
        ' Brands ranked by amount per store; below rank 1 they are summed into 999999998.
        Equal("1/本店/101/アルファ 1/本店/999999998/その他計 2/駅前店/103/ガンマ " &
              "99998/指定店合計/103/ガンマ 99998/指定店合計/999999998/その他計 99999/店舗合計/103/ガンマ 99999/店舗合計/999999998/その他計",
              DataKeys(lines), "lines")
        ' In store 1, brand 101 totals 2250 against 2000 for 102, so 101 keeps rank 1 and 102 goes
        ' to その他計. Over all stores 103 (3000) outranks 101 (2250). A block with nothing ordered
        ' leaves the rate, its fifth value, empty.
        Dim zero = "0,0,0,0,,0,0,"
        ' January has 10×150=1500 ordered, 4×150=600 received, 4/10 = 40 and 6 left worth 900;
        ' February has 5 ordered and 5 received, leaving 0; the closing block sums both to 15,
        ' 2250, 9, 1350, 60, 6, 900.
        Equal("1,本店,101,アルファ," &
              "10,1500,4,600,40,6,900," & zero & zero & "10,1500,4,600,40,6,900," &
              zero & "5,750,5,750,100,0,0," & zero & "5,750,5,750,100,0,0," &
              zero & zero & zero & zero &
              "15,2250,9,1350,60,6,900,", lines(6), "store 1, brand 101")
        ' This line is 101 and 102 over all stores: 15+20 = 35 ordered, 2250+2000 = 4250, 9
        ' received worth 1350, 9/35 ≈ 25.7 written as 25, and 26 left worth 2900.
        Check(lines(12).StartsWith("99999,店舗合計,999999998,その他計,10,1500,4,600,40,6,900,") AndAlso
              lines(12).EndsWith(",35,4250,9,1350,25,26,2900,"), "all stores below rank 1: " & lines(12))
    End Sub

    <Test>
    Public Sub Closing_day_20_still_sums_the_three_calendar_months()
        Prepare()
        ' Closing day 20 in SYSTM; the checks below expect the window to stay on calendar months.
        Sql("UPDATE SYSTM SET SIME = 20")
        ThreeMonths()
        ' A December 25 line for store 1, brand 101; the total staying at 15 shows that it was
        ' left out.
        Order(1, 101, 1, 20251225, 50, 0, 150)
        Dim lines = ExportCsv("sime.csv", "0")
        Check(lines(6).StartsWith("1,本店,101,") AndAlso lines(6).EndsWith(",15,2250,9,1350,60,6,900,"), "December left out: " & lines(6))
        ' Brand 102's March 25 order of 20 at 100 fills the last blocks; with nothing received,
        ' its rate field is empty.
        Check(lines(7).EndsWith(",20,2000,0,0,,20,2000,20,2000,0,0,,20,2000,20,2000,0,0,,20,2000,"), "March 21-31 in the last period: " & lines(7))
    End Sub

    <Test>
    Public Sub Amounts_over_two_billion_are_written_in_full()
        Prepare()
        ' 2000 × 1,500,000 = 3,000,000,000, above the 2,147,483,647 an Int32 can hold, so the
        ' expected text appears only if the amount is not held in an Int32.
        Order(1, 101, 1, 20260105, 2000, 0, 1500000)
        Check(ExportCsv("large.csv", "0")(6).StartsWith("1,本店,101,アルファ,2000,3000000000,0,0,,2000,3000000000,"), "first period")
    End Sub

    <Test>
    Public Sub Single_brand_field_without_To_box_picks_that_brand()
        StartOnceAndEdit(Sub(x)
                             ' Edits fields 2 and 12 of the brand row in the screen definition
                             ' that the first start wrote.
                             SetField(x, "Xmlメーカー", 2, "0001")
                             SetField(x, "Xmlメーカー", 12, "000000000")
                         End Sub)
        ResetDb()
        ThreeMonths()
        ' 102 typed in the From box alone limits the output to that brand, which ThreeMonths
        ' orders only in store 1.
        Dim lines = ExportCsv("single.csv", "0", Sub(dlg) Run(Sub() dlg.txtメーカーFrom.Text = "102"))
        Equal("1/本店/102/ベータ", DataKeys(lines), "lines")
    End Sub

    <Test>
    Public Sub Unticked_brand_and_season_drop_their_order_lines()
        Prepare()
        ThreeMonths()
        ' Store 2, brand 101, season 2. Unticking season 2 drops this line and unticking brand 102
        ' drops store 1's 102 line, which leaves 101 in store 1 and 103 in store 2.
        Order(2, 101, 2, 20260112, 7, 0, 100)
        Dim lines = ExportCsv("untick.csv", "0", Sub(dlg)
                                                     Untick(Of Frmメーカー選択)(dlg, "btnItem8", "102 ベータ")
                                                     Untick(Of Frm季節選択)(dlg, "btnItem19", "2 秋冬")
                                                 End Sub)
        Equal("1/本店/101/アルファ 2/駅前店/103/ガンマ", DataKeys(lines), "lines")
    End Sub

    ''' <summary>Focuses a free-choice button (the program loads its list), opens the list and unticks a line.</summary>
    Private Sub Untick(Of T As Form)(dlg As Frmプリント範囲, button As String, line As String)
        ' Find searches nested containers too; (0) throws if the button name is wrong.
        Dim btn = Run(Function() CType(dlg.Controls.Find(button, True)(0), Button))
        Run(Sub() btn.Focus())
        ' The click is posted with BeginInvoke so that Run returns before the list form opens;
        ' OpenForm then waits for that form.
        Run(Sub() dlg.BeginInvoke(Sub() btn.PerformClick()))
        Dim list = OpenForm(Of T)()
        Run(Sub()
                Dim lst = CType(list.Controls.Find("lst選択", True)(0), CheckedListBox)
                ' IndexOf needs the exact shown text, such as "102 ベータ"; an unknown line gives -1,
                ' and SetItemChecked throws on it.
                lst.SetItemChecked(lst.Items.IndexOf(line), False)
                list.Close()
            End Sub)
    End Sub

    <Test>
    Public Sub Month_without_order_lines_says_message_15_and_writes_nothing()
        Prepare()
        ' The only order falls in April, outside January to March, so nothing qualifies.
        Order(1, 101, 1, 20260401, 10, 0, 100)
        RunProgram(Sub()
                       Dim dlg = Dialog("0")
                       KeyNoWait(dlg, 8)
                       Equal("該当するデータがありません。", Message())
                       ' No open form of type DialogForm means that the save dialog was never
                       ' shown.
                       Check(Run(Function() Application.OpenForms.Cast(Of Form).All(Function(f) f.GetType().Name <> "DialogForm")), "no save dialog")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub Cancelled_or_misnamed_file_says_21_or_23()
        Prepare()
        ThreeMonths()
        RunProgram(Sub()
                       Dim dlg = Dialog("0")
                       KeyNoWait(dlg, 8)
                       ' Nothing cancels the save dialog (message 21); after that, a name without
                       ' .csv gives message 23.
                       SaveAs(Nothing)
                       WaitUntil(Function() dlg.CntFP.mcntFPstrMsg = "出力を中止しました。", "message 21")
                       KeyNoWait(dlg, 8)
                       SaveAs(NewFile("noext"))
                       WaitUntil(Function() dlg.CntFP.mcntFPstrMsg = "ＣＳＶファイル名（.csv）を指定してください。", "message 23")
                       Key(dlg, 1)
                   End Sub)
        ' The misnamed file must not have been created.
        Check(Not File.Exists(Path.Combine(OutDir, "noext")), "nothing written")
    End Sub

    <Test>
    Public Sub Save_dialog_opens_in_the_folder_used_last_time()
        Prepare(Sub(x)
                    ' Settings that turn on reuse of the last folder, with /tmp as that folder.
                    x.Element("XmlCSV_WRITE_Last").Value = "1"
                    x.Element("XmlCSV_WRITE_PATHLast").Value = "/tmp"
                End Sub)
        ThreeMonths()
        Dim folder = Path.GetDirectoryName(NewFile(Path.Combine("last", "a.csv")))
        RunProgram(Sub()
                       Dim dlg = Dialog("0")
                       KeyNoWait(dlg, 8)
                       ' SaveAs returns the folder the dialog opened in, followed by |.
                       Check(SaveAs(Path.Combine(folder, "a.csv")).StartsWith("/tmp|"), "opens in the folder of the settings")
                       WaitUntil(Function() dlg.CntFP.mcntFPstrMsg = "ＣＳＶ出力が終了しました。", "message 27")
                       KeyNoWait(dlg, 8)
                       Check(SaveAs(Nothing).StartsWith(folder & "|"), "opens in the folder used last")
                       Key(dlg, 1)
                   End Sub)
        ' The folder of the successful save is written back to DBinit.xml, which is read here with
        ' SJIS as the program writes it.
        Equal(folder, XDocument.Parse(File.ReadAllText(IniFile("DBinit.xml"), SJIS)).Root.Element("XmlCSV_WRITE_PATHLast").Value, "kept for the next start")
    End Sub

End Module
