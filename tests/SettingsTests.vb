Option Strict Off
Imports cls共通処理

''' <summary>Settings dialog (Shift+F5) and the screen-definition file.</summary>
Public Module SettingsTests

    ''' <summary>Shift+F5 on the dialog, then the given number typed into the password box.</summary>
    Private Sub OpenSettings(dlg As Frmプリント範囲, password As String)
        ' To Key, 17 means Shift+F5: (17−1) mod 12 = 4 picks F5, and any number above 12 adds
        ' Shift; it runs without waiting because the password box is modal.
        KeyNoWait(dlg, 17)
        Dim pw = OpenForm(Of FrmPassWord)()
        Run(Sub()
                ' Types into the password box's first text box and presses its accept button.
                pw.Controls.OfType(Of TextBox)().First().Text = password
                CType(pw.AcceptButton, Button).PerformClick()
            End Sub)
    End Sub

    <Test>
    Public Sub Shift_F5_opens_the_settings_with_the_super_password_and_F1_closes_them()
        Prepare()
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       OpenSettings(dlg, "1234")
                       Dim frm = OpenForm(Of H7633DK.FrmH7633DK_設定)()
                       ' Joins the header labels and the enabled function-key captions with bars,
                       ' each caption's line break turned into a space.
                       Dim shown = Run(Function() String.Join("|", frm.Controls.OfType(Of cntHaedPanel86.cntHeadPanel86)().First().Controls.OfType(Of Label)().Select(Function(l) l.Text)) & "|" &
                                                  String.Join("|", frm.Controls.OfType(Of cntFkeyPanel86.cntFkeyPanel86)().First().Controls.OfType(Of Button)().Where(Function(b) b.Enabled).Select(Function(b) b.Text.Replace(vbCrLf, " "))))
                       Check(shown.StartsWith("発注入庫残集計|") AndAlso shown.EndsWith("|F1 終了|F3 中止|F12 実行"), "header and keys: " & shown)
                       Key(frm, 1)
                       ' The settings form must be hidden before F1 on the dialog can end the
                       ' program.
                       WaitUntil(Function() Not frm.Visible, "the settings closed")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub Shift_F5_with_a_wrong_password_says_so_and_closes_the_settings()
        Prepare()
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       OpenSettings(dlg, "4321")
                       Equal("パスワードが違います。処理を終了します。", Message())
                       ' Passes once no settings form is visible, including when none is open at
                       ' all.
                       WaitUntil(Function() Application.OpenForms.OfType(Of H7633DK.FrmH7633DK_設定)().All(Function(f) Not f.Visible), "the settings closed")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub First_start_writes_the_default_screen_definition()
        Prepare()
        ' Prepare deleted the screen definition, so starting and closing at once writes the
        ' default one.
        RunProgram(Sub() Key(OpenForm(Of Frmプリント範囲)(), 1))
        Dim text = File.ReadAllText(ScreenFile, SJIS)
        Check(text.StartsWith("<?xml version=""1.0"" encoding=""shift_jis""?>"), "Shift_JIS declaration")
        Dim x = XDocument.Parse(text).Root
        Check(x.Element("Xmlタイトル").Value.Contains(",発注入庫残集計"), "title row")
        Check(x.Element("Xml委託").Value.StartsWith("Dummy,順位指定 : 　　,0001,"), "rank row")
        Check(x.Element("Xml帳票ヘッダーA").Value.StartsWith("Dummy,月,日,ブランド,発注,入庫,残数,入庫率,"), "report captions")
    End Sub

    <Test>
    Public Sub Unreadable_screen_definition_says_message_90_and_closes()
        Prepare()
        ' The unclosed elements make the file unparseable.
        File.WriteAllText(ScreenFile, "<XmlData><Xml店舗>", SJIS)
        RunProgram(Sub()
                       ' Prints the marker that lets the runner accept the program ending the
                       ' process itself; if RunProgram returns instead, the throw after it fails
                       ' the test.
                       ExpectEnd()
                       Equal("画面定義ファイルが読めません。", Message())
                   End Sub)
        Throw New Exception("the program did not end")
    End Sub

End Module
