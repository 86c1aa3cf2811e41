' Builds the column layouts of the form's in-memory tables and feeds already-read rows into
' per-row processing. The main table's layout is cloned into gdtbWork, so both share one schema,
' with one composite key and numbered column groups. The print and work tables get their own keys
' and columns. Each setup routine adds columns to an existing table, so it must run once before
' any rows are stored; a second call would add columns whose names already exist. The transfer
' routine handles only type 1, passing every row of the monitor-detail output table to
' subData_Syori_発注 in row order.
Option Strict Off
Option Explicit On

Partial Public Class mFrmH7633DK
    Inherits System.Windows.Forms.Form
    '============================================================================
    '　処理内容　：　メインデータテーブルのカラム定義
    '============================================================================
    Private Sub subMainDataTable_Set()

        ' Two slots, one for each column of the composite primary key TENPO+MAKER.
        Dim Column(1) As DataColumn
        Dim Index As Integer

        ' Clear removes rows only, not columns, so the Columns.Add calls below still expect a
        ' table that has no columns yet.
        gdtbMain.Clear()

        Column(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        gdtbMain.Columns("TENPO").DefaultValue = 0

        Column(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))
        gdtbMain.Columns("MAKER").DefaultValue = 0

        ' The key is the whole array, so a row is unique per store/maker pair; adding a second row
        ' with the same pair fails.
        gdtbMain.PrimaryKey = Column

        ' Format(Index, "00") zero-pads the suffix, so Index 3 gives names such as HKOSU_03 and
        ' SUKEI_03; nine groups of six columns make 54 decimal columns.
        For Index = 1 To 9    '1999/10/25追加

            gdtbMain.Columns.Add("HKOSU_" & Format(Index, "00"), GetType(Decimal))
            gdtbMain.Columns("HKOSU_" & Format(Index, "00")).DefaultValue = 0

            gdtbMain.Columns.Add("SKOSU_" & Format(Index, "00"), GetType(Decimal))
            gdtbMain.Columns("SKOSU_" & Format(Index, "00")).DefaultValue = 0

            gdtbMain.Columns.Add("ZKOSU_" & Format(Index, "00"), GetType(Decimal))
            gdtbMain.Columns("ZKOSU_" & Format(Index, "00")).DefaultValue = 0

            gdtbMain.Columns.Add("HUKEI_" & Format(Index, "00"), GetType(Decimal))
            gdtbMain.Columns("HUKEI_" & Format(Index, "00")).DefaultValue = 0

            gdtbMain.Columns.Add("SUKEI_" & Format(Index, "00"), GetType(Decimal))
            gdtbMain.Columns("SUKEI_" & Format(Index, "00")).DefaultValue = 0

            gdtbMain.Columns.Add("ZUKEI_" & Format(Index, "00"), GetType(Decimal))
            gdtbMain.Columns("ZUKEI_" & Format(Index, "00")).DefaultValue = 0

        Next

        ' These totals and LANK come after the numbered groups, so they follow the 54 grouped
        ' columns in column order.
        gdtbMain.Columns.Add("KOSU", GetType(Decimal))
        gdtbMain.Columns("KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("UKEI", GetType(Decimal))
        gdtbMain.Columns("UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("LANK", GetType(Integer))
        gdtbMain.Columns("LANK").DefaultValue = 0

        ' Cloning happens after every column is added, so gdtbWork gets the full schema, key
        ' included, but none of gdtbMain's rows.
        gdtbWork = gdtbMain.Clone()

    End Sub

    '============================================================================
    '　処理内容　：　印刷用データテーブルのカラム定義
    '============================================================================
    Private Sub subPrintDataTable_Set()

        ' Four key columns; a print row is identified by store, page, month and line (GYO)
        ' together.
        Dim Column(3) As DataColumn
        Dim Index As Integer

        gdtbPrint.Clear()

        Column(0) = gdtbPrint.Columns.Add("TENPO", GetType(Integer))
        gdtbPrint.Columns("TENPO").DefaultValue = 0

        Column(1) = gdtbPrint.Columns.Add("PAGE", GetType(Integer))
        gdtbPrint.Columns("PAGE").DefaultValue = 0

        Column(2) = gdtbPrint.Columns.Add("MONTH", GetType(Integer))
        gdtbPrint.Columns("MONTH").DefaultValue = 0

        Column(3) = gdtbPrint.Columns.Add("GYO", GetType(Integer))
        gdtbPrint.Columns("GYO").DefaultValue = 0

        gdtbPrint.PrimaryKey = Column

        gdtbPrint.Columns.Add("NAME", GetType(String))
        gdtbPrint.Columns("NAME").DefaultValue = ""

        ' Eight numbered groups of nine columns (flag, maker, name, the quantity columns), so 72
        ' columns from _01 to _08, one fewer group than the main table.
        For Index = 1 To 8

            gdtbPrint.Columns.Add("FLAG_" & Format(Index, "00"), GetType(Integer))        '1999/11/20 add
            gdtbPrint.Columns("FLAG_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("MAKER_" & Format(Index, "00"), GetType(Integer))
            gdtbPrint.Columns("MAKER_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("MNM_" & Format(Index, "00"), GetType(String))
            gdtbPrint.Columns("MNM_" & Format(Index, "00")).DefaultValue = ""

            gdtbPrint.Columns.Add("HKOSU_" & Format(Index, "00"), GetType(Decimal))
            gdtbPrint.Columns("HKOSU_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("SKOSU_" & Format(Index, "00"), GetType(Decimal))
            gdtbPrint.Columns("SKOSU_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("ZKOSU_" & Format(Index, "00"), GetType(Decimal))
            gdtbPrint.Columns("ZKOSU_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("HUKEI_" & Format(Index, "00"), GetType(Decimal))
            gdtbPrint.Columns("HUKEI_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("SUKEI_" & Format(Index, "00"), GetType(Decimal))
            gdtbPrint.Columns("SUKEI_" & Format(Index, "00")).DefaultValue = 0

            gdtbPrint.Columns.Add("ZUKEI_" & Format(Index, "00"), GetType(Decimal))
            gdtbPrint.Columns("ZUKEI_" & Format(Index, "00")).DefaultValue = 0

        Next

    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：ワーク用データデーブルの項目定義を行う
    '　引数：
    '　戻値: なし
    '------------------------------------------------------------------------------------------------------
    Private Sub subworkMDataTable_Set()

        '２次元データを２つにダウンしたため、構造を変更する。 2011/06/02
        Dim Column(2) As DataColumn

        ' Same rule as the other setup routines: only rows are cleared, so running this twice
        ' would try to add duplicate column names.
        gdtbWorkM.Clear()

        Column(0) = gdtbWorkM.Columns.Add("TENPO", GetType(Integer))
        gdtbWorkM.Columns("TENPO").DefaultValue = 0

        Column(1) = gdtbWorkM.Columns.Add("MAKER", GetType(Integer))
        gdtbWorkM.Columns("MAKER").DefaultValue = 0

        ' Keyed on store and maker like the main table, so each pair can hold only one NAME, PAGE
        ' and POS entry.
        gdtbWorkM.PrimaryKey = Column

        gdtbWorkM.Columns.Add("NAME", GetType(String))
        gdtbWorkM.Columns("NAME").DefaultValue = ""

        gdtbWorkM.Columns.Add("PAGE", GetType(Integer))
        gdtbWorkM.Columns("PAGE").DefaultValue = 0

        gdtbWorkM.Columns.Add("POS", GetType(Integer))
        gdtbWorkM.Columns("POS").DefaultValue = 0

    End Sub
    '============================================================================
    '　処理内容　：　ＤＢデータ(読込済)をメインデータテーブルにセットする
    '　引　　数　：　（入力）intType As Integer
    '　戻 り 値　：　
    '　処理説明　：　ＤＢ読込済...抽出データをメインデータテーブルにセット
    '　　　　　　：　
    '============================================================================
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        Dim intLoopCNT1            As Integer                  'ループカウンタ
        Dim intLoopCNT2            As Integer                  'ループカウンタ

        ' Only type 1 is handled; any other value falls through and leaves the tables unchanged.
        Select Case intType
            Case 1
                With gFrmモニター明細
                    ' The row count is read once before the loop, so the bound is fixed at the
                    ' count taken at entry; an empty table skips the loop.
                    intLoopCNT2 = .gdtbOutTableM.Rows.Count
                    For intLoopCNT1 = 0 To intLoopCNT2 - 1
                        subData_Syori_発注(.gdtbOutTableM.Rows(intLoopCNT1))
                    Next
                End With
        End Select
    End Sub


End Class
