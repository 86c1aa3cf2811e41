Option Strict Off
Imports cls共通処理

''' <summary>Build and start — the program opens its print-range dialog.</summary>
Public Module StartTests

    <Test>
    Public Sub Start_opens_the_dialog_with_header_and_keys()
        ' These settings values appear in the header as labels of their own, which the bar-wrapped
        ' checks below match whole.
        Prepare(Sub(x)
                    x.Element("Xml店舗").Value = "12"
                    x.Element("Xml端末").Value = "3"
                    x.Element("Xml担当者").Value = "00042"
                End Sub)
        RunProgram(Sub()
                       Dim dlg = OpenForm(Of Frmプリント範囲)()
                       Dim header = Run(Function() String.Join("|", dlg.CntHP.Controls.OfType(Of Label).Select(Function(l) l.Text)))
                       For Each s In {"発注入庫残集計", "H7633DK", "Ver 1.0.0", "|12|", "|3|", "|00042|"}
                           Check(header.Contains(s), "header shows " & s & ": " & header)
                       Next
                       ' Lists only enabled keys, in control order, with line breaks in captions
                       ' turned into spaces.
                       Dim keys = Run(Function() String.Join("|", dlg.CntFP.Controls.OfType(Of Button).Where(Function(b) b.Enabled).Select(Function(b) b.Text.Replace(vbCrLf, " "))))
                       Equal("F1 終了|F5 表示|F6 即印字|F7 ＰＤＦ|F8 ＣＳＶ", keys, "keys")
                       Key(dlg, 1)
                   End Sub)
    End Sub

    <Test>
    Public Sub Start_without_settings_file_says_so_and_ends()
        Prepare()
        ' With the settings file gone the program cannot start, so it ends the process after its
        ' message.
        File.Delete(IniFile("DBinit.xml"))
        RunProgram(Sub()
                       ' The marker tells the runner that the process is expected to end; the
                       ' throw after RunProgram runs only if the program returns, which fails the
                       ' test.
                       ExpectEnd()
                       Equal("プログラム開始できませんでした。強制終了いたします。", Message())
                   End Sub)
        Throw New Exception("the program did not end")
    End Sub

    <Test>
    Public Sub Start_without_database_says_so_and_ends()
        ' Port 1 has no database, and the 3-second timeout keeps the failed connection short.
        Prepare(Sub(x) x.Element("Xmlオラクル").Value = "Host=127.0.0.1;Port=1;Database=none;Username=none;Password=none;Timeout=3")
        RunProgram(Sub()
                       ExpectEnd()
                       Equal("データベースに接続できませんでした。強制終了いたします。", Message())
                   End Sub)
        Throw New Exception("the program did not end")
    End Sub

    <Test>
    Public Sub F1_closes_the_program_and_writes_the_settings_back()
        ' Values that F1 writes back to the settings file, compared after the program ends.
        Prepare(Sub(x)
                    x.Element("Xml担当者").Value = "7"
                    x.Element("Xml担当Level").Value = "02"
                    x.Element("XmlCSV_WRITE_PATHLast").Value = "/tmp/last"
                End Sub)
        RunProgram(Sub() Key(OpenForm(Of Frmプリント範囲)(), 1))
        Dim ini = XDocument.Parse(File.ReadAllText(IniFile("DBinit.xml"), SJIS)).Root
        ' Staff "7" comes back padded to five digits, level "02" without its leading zero, and the
        ' CSV folder unchanged.
        Equal("00007", ini.Element("Xml担当者").Value, "staff number")
        Equal("2", ini.Element("Xml担当Level").Value, "staff level")
        Equal("/tmp/last", ini.Element("XmlCSV_WRITE_PATHLast").Value, "last CSV folder")
    End Sub

End Module
