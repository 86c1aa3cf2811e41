Option Strict Off
Imports System.Drawing
Imports cls共通処理

''' <summary>The print-range dialog — fields, groups, input checks, free-choice lists, keys, staff number.</summary>
Public Module DialogTests

    <Test>
    Public Sub Default_definition_shows_the_fields_lists_and_group()
        Prepare()
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       ' Shown keeps only visible controls, in Controls order, so this fixes both
                       ' the captions and the order in which the screen built them.
                       Equal("lblItem1=店舗*:|lblItem2=未入庫*:|lblNote2=以降３ヶ月|lblItem8=ブランド*:|lblItem13=順位指定 :|lblNote13=０は全印刷|lblItem19=季節*:",
                             Shown(dlg, Function(c) TypeOf c Is Label AndAlso c.Name Like "lbl*", Function(c) c.Name & "=" & c.Text.Trim()), "captions and notes")
                       Equal("btnItem1=自由選択|btnItem8=自由選択|btnItem19=自由選択", Shown(dlg, Function(c) TypeOf c Is Button, Function(c) c.Name & "=" & c.Text), "lists")
                       ' The year-month defaults to the current month, and the rank defaults to 0,
                       ' which the note says prints all.
                       Equal("txt年月From=" & Now.ToString("yyyy/MM") & "|txt委託From=0", Shown(dlg, Function(c) TypeOf c Is TextBox, Function(c) c.Name & "=" & c.Text), "fields")
                       Equal("gbxChk1=印字対象", Shown(dlg, Function(c) TypeOf c Is GroupBox, Function(c) c.Name & "=" & c.Text.Trim()), "groups")
                       ' By default only 店別 is ticked in 印字対象.
                       Equal("店別=True|指定店計=False|全店計=False", Shown(Item(dlg, "gbxChk1"), Function(c) True, Function(c) c.Text & "=" & CType(c, CheckBox).Checked), "印字対象")
                       Key(dlg, 1)
                   End Sub)
        ' A start without a screen definition writes the default one to ScreenFile.
        Check(File.Exists(ScreenFile), "the default definition was written")
    End Sub

    <Test>
    Public Sub Edited_definition_changes_the_screen_on_the_next_start()
        StartOnceAndEdit(Sub(x)
                             ' Field 2 of the season row set to 0000 hides its button, and field
                             ' 17 of the title row sets the header title, as the checks below
                             ' expect.
                             SetField(x, "Xml季節", 2, "0000")
                             SetField(x, "Xmlタイトル", 17, "入庫残テスト")
                         End Sub)
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       Equal("btnItem1|btnItem8", Shown(dlg, Function(c) TypeOf c Is Button, Function(c) c.Name), "季節 hidden")
                       Check(Header(dlg).StartsWith("入庫残テスト|"), "header title: " & Header(dlg))
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test(Args:="3")>
    Public Sub Argument_3_ticks_option_3_of_radio_group_2()
        ' With field 1 of radio row 2 set to 1 by RadioGroup2Start, the argument "3" is expected
        ' to tick rbn2_3.
        RadioGroup2Start("rbn2_3")
    End Sub

    <Test(Args:="x")>
    Public Sub Argument_that_is_no_number_ticks_option_6()
        ' An argument that is not a number is expected to tick rbn2_6.
        RadioGroup2Start("rbn2_6")
    End Sub

    <Test>
    Public Sub Bad_year_month_or_rank_is_refused_and_F5_outputs_nothing()
        Prepare()
        ' An order on day 5 of the current month (for example 202601*100+5 = 20260105), so data
        ' exists and only the input errors can stop F5.
        Order(1, 101, 1, CInt(Now.ToString("yyyyMM")) * 100 + 5, 10, 4, 1000D)
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       ' Month 13 is refused: the footer shows the message, mblnERR_On is set and
                       ' the box turns LightPink.
                       Run(Sub() dlg.txt年月From.Text = "2024/13")
                       Equal("年月を設定してください。", Footer(dlg), "footer")
                       Check(Run(Function() dlg.mblnERR_On AndAlso dlg.txt年月From.BackColor = Color.LightPink), "year-month in error")
                       Run(Sub() dlg.txt年月From.Text = "2024/12")
                       Check(Run(Function() Not dlg.mblnERR_On AndAlso dlg.CntFP.mcntFPstrMsg = ""), "a good value clears the error")
                       ' Both a four-digit number and letters are refused as the rank.
                       For Each bad In {"1000", "abc"}
                           Run(Sub() dlg.txt委託From.Text = bad)
                           Equal("順位を設定してください。", Footer(dlg), "footer for rank " & bad)
                       Next
                       ' F5 while an error is shown gives message 17 and opens no mFrmRptPrint
                       ' preview.
                       KeyNoWait(dlg, 5)
                       WaitUntil(Function() Footer(dlg) = "入力エラーがあります。確認してください。", "message 17 in the footer")
                       Check(Run(Function() Application.OpenForms.OfType(Of H7633DK.mFrmRptPrint)().Count()) = 0, "no preview")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub Free_choice_lists_show_the_masters_and_keep_the_ticks()
        Prepare()
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       ' Each list shows code and name from its master; List's n is the item
                       ' number in the button's name.
                       Equal("1 本店|2 駅前店", List(dlg, 1), "stores")
                       Equal("1 春夏|2 秋冬", List(dlg, 19), "seasons")
                       ' Unticks index 1, brand 102; the returned text shows the ticks as they
                       ' were when the list opened.
                       Equal("101 アルファ|102 ベータ|103 ガンマ", List(dlg, 8, untick:=1), "brands")
                       ' On reopening, 102 shows as unticked (-), and the brand form's
                       ' mudtmaker_SET holds blnSEL False for it.
                       Equal("101 アルファ|-102 ベータ|103 ガンマ", List(dlg, 8), "brands reopened")
                       Equal("101=True|102=False|103=True", Run(Function() String.Join("|",
                             dlg.gFrmメーカー選択.mudtmaker_SET.Select(Function(s) s.intCd & "=" & s.blnSEL))), "brand choice")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub Shift_F1_changes_the_staff_number_and_F1_keeps_it()
        ' The settings start with staff number 00007; KeyNoWait with 13 opens Frm担当者入力.
        Prepare(Sub(x) x.Element("Xml担当者").Value = "00007")
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       ' "abc" is refused and 00007 stays; 42 is shown padded as 00042 and saved
                       ' to DBinit.xml.
                       For Each typed In {"abc", "42"}
                           KeyNoWait(dlg, 13)
                           Dim box = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = "Frm担当者入力"), "Frm担当者入力")
                           Run(Sub()
                                   box.Controls.Find("txt担当者", False)(0).Text = typed
                                   CType(box.Controls.Find("btnOK", False)(0), Button).PerformClick()
                               End Sub)
                           WaitUntil(Function() box.IsDisposed, "the staff box closes")
                           Check(Header(dlg).Contains(If(typed = "42", "|00042|", "|00007|")), "header after " & typed & ": " & Header(dlg))
                       Next
                       Key(dlg, 1)
                   End Sub)
        Equal("00042", XDocument.Parse(File.ReadAllText(IniFile("DBinit.xml"), SJIS)).Root.Element("Xml担当者").Value, "staff number kept")
    End Sub

#Region "Helpers"
    ''' <summary>The visible controls in parent that match, as "a|b|c" in screen-building order.</summary>
    Private Function Shown(parent As Control, match As Func(Of Control, Boolean), text As Func(Of Control, String)) As String
        ' Only visible controls count, in the order of parent.Controls, and the read goes through
        ' Run like every control access in these tests.
        Return Run(Function() String.Join("|", From c In parent.Controls.Cast(Of Control)() Where c.Visible AndAlso match(c) Select text(c)))
    End Function

    Private Function Item(dlg As Form, name As String) As Control
        ' False restricts the search to direct children; (0) throws if none is found.
        Return Run(Function() dlg.Controls.Find(name, False)(0))
    End Function

    Private Function Header(dlg As Frmプリント範囲) As String
        ' The header labels joined by |, so checks can look for pieces such as the title or
        ' |00042|.
        Return Run(Function() String.Join("|", dlg.CntHP.Controls.OfType(Of Label).Select(Function(l) l.Text)))
    End Function

    Private Function Footer(dlg As Frmプリント範囲) As String
        ' The footer message is the first Label in CntFP.
        Return Run(Function() dlg.CntFP.Controls.OfType(Of Label)().First().Text)
    End Function

    ''' <summary>Focuses item n's list button, clicks it, unticks line untick, closes with OK; returns
    ''' the lines as shown ("-" before an unticked one).</summary>
    Private Function List(dlg As Frmプリント範囲, n As Integer, Optional untick As Integer = -1) As String
        Dim btn = CType(Item(dlg, "btnItem" & n), Button)
        Run(Sub() btn.Focus())
        ' Focus comes before the click, and the click is posted with BeginInvoke so that Run
        ' returns while the list form is open.
        Run(Sub() dlg.BeginInvoke(New Action(Sub() btn.PerformClick())))
        Dim frm = OpenForm(Of Frm自由選択)()
        Dim lines = Run(Function()
                            Dim lst = CType(frm.Controls.Find("lst選択", False)(0), CheckedListBox)
                            Dim r = String.Join("|", From i In Enumerable.Range(0, lst.Items.Count)
                                                     Select If(lst.GetItemChecked(i), "", "-") & lst.Items(i).ToString())
                            ' The untick happens after r is built, so the returned text never
                            ' shows it.
                            If untick >= 0 Then lst.SetItemChecked(untick, False)
                            CType(frm.Controls.Find("btnOK", False)(0), Button).PerformClick()
                            Return r
                        End Function)
        ' Waits until the list form is neither modal nor holding a handle, that is, until it has
        ' fully closed.
        WaitUntil(Function() Not frm.Modal AndAlso Not frm.IsHandleCreated, "the list closes")
        Return lines
    End Function

    Private Sub RadioGroup2Start(expected As String)
        ' Sets field 1 of radio row 2 to 1 in a fresh definition, then starts with the test's
        ' argument.
        StartOnceAndEdit(Sub(x) SetField(x, "Xmlラジオ2", 1, "1"))
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       Equal(expected, Shown(Item(dlg, "gbxRbn2"), Function(c) CType(c, RadioButton).Checked, Function(c) c.Name), "ticked")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    ''' <summary>Lets the program write its default screen definition in a first start (a process
    ''' of its own), then edits that file.</summary>
    Friend Sub StartOnceAndEdit(edit As Action(Of XElement))
        ' Runs the test executable under mono in a process of its own, with H7633DK_TEST naming
        ' FirstStart, so that start begins without a screen definition.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Dir, "H7633DK.Tests.exe") & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = Dir}
        psi.EnvironmentVariables("H7633DK_TEST") = GetType(DialogTests).FullName & "." & NameOf(FirstStart)
        Using p = Process.Start(psi)
            ' Standard output is read to the end before WaitForExit, so a full pipe cannot stall
            ' the child process.
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ' The child's output must contain PASS, and the definition file must exist afterwards.
            Check(output.Contains("PASS") AndAlso File.Exists(ScreenFile), "first start: " & output)
        End Using
        ' Read with SJIS and written back the same way; False makes the StreamWriter overwrite the
        ' file.
        Dim x = XDocument.Parse(File.ReadAllText(ScreenFile, SJIS))
        edit(x.Root)
        Using w As New StreamWriter(ScreenFile, False, SJIS)
            x.Save(w)
        End Using
    End Sub

    ''' <summary>Run by StartOnceAndEdit in a process of its own: a start without screen definition.</summary>
    Public Sub FirstStart()
        Prepare()
        RunProgram(Sub() Key(OpenForm(Of Frmプリント範囲)(), 1))
    End Sub

    ''' <summary>Sets field i of a comma-separated definition row.</summary>
    Friend Sub SetField(x As XElement, row As String, i As Integer, value As String)
        ' Field indexes start at 0; an i past the end throws, and a value that holds a comma would
        ' add fields.
        Dim f = x.Element(row).Value.Split(","c)
        f(i) = value
        x.Element(row).Value = String.Join(",", f)
    End Sub
#End Region

End Module
