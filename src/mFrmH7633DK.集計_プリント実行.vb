' Accumulates order and delivery rows into gdtbMain by store and maker. Each quantity and amount
' is split into nine ten-day periods over three months, then the table is sorted and passed on for
' printing. Fncプリント実行処理 drives the run: it reads the screen options into globals, clears the work
' tables and fills gDateData with the nine periods before fetching data. Each order row given to
' subData_Syori_発注 flows through subData_Syori_発注_Item into subData_Syori_Item. FncDateType_Get
' depends on gDateData being set first, and FncTenpo_Check reads the store selection held by the
' range form. subPDFFile_Out separately prepares the PDF file name and reports the write status.
Option Strict On

Imports Microsoft.VisualBasic
Imports System.Data

Partial Public Class mFrmH7633DK
    Inherits System.Windows.Forms.Form

    ' XMLのデーターを入れる構造体
    Public Structure XmlData
        ''' <summary>
        ''' Every field is a String, so codes, dates and check or radio states are all held as text.
        ''' </summary>
        Public Xml名称 As String              ' 名称
        Public Xmlタイトル As String          ' タイトル
        Public Xml店舗 As String              ' 店舗
        Public Xml年月 As String              ' 年月
        Public Xml日付 As String              ' 日付
        Public Xml大分類 As String            ' 大分類
        Public Xml分類 As String              ' 分類
        Public Xml部門 As String              ' 部門
        Public Xml仕入先 As String            ' 仕入先
        Public Xmlメーカー As String          ' メーカー
        Public Xml商品 As String              ' 商品
        Public Xml得意先 As String            ' 得意先
        Public Xml担当者 As String            ' 担当者
        Public Xmlクラス As String            ' クラス
        Public Xml委託 As String              ' 委託
        Public Xmlレポート As String            ' レポート
        Public Xmlレジ As String              ' レジ
        Public Xml品番 As String              ' 品番
        Public Xmlカラー As String            ' カラー
        Public Xmlサイズ As String            ' サイズ
        Public Xml季節 As String              ' 季節
        '-------------------------------------------------------
        Public Xml年月日 As String            ' 年月日
        Public Xml年月日２ As String           ' 年月日２
        Public Xml年月日３ As String           ' 年月日３
        Public Xml年月日４ As String           ' 年月日４
        Public Xml年月日５ As String           ' 年月日５

        Public Xml店舗１ As String             ' 店舗１
        Public Xmlテンダー As String           ' テンダー
        Public Xmlカラー名称 As String        ' カラー名称
        Public Xmlサイズ名称 As String        ' サイズ名称
        '-------------------------------------------------------
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlチェック3 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        '-------------------------------------------------------
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String

    End Structure

    ''' <summary>
    ''' 発注入庫残明細行追加処理
    ''' </summary>
    ''' <param name="dROW"></param>
    ''' <remarks></remarks>
    Private Sub subData_Syori_発注(ByVal dROW As DataRow)

        Dim intTenpo As Integer

        ' CInt fails on a DBNull TENPO, so every source row must carry a store code.
        intTenpo = CInt(dROW("TENPO"))

        '計算対象として選択されているのか判定
        '--店舗計対象
        If gblnItemTenpo = True Then
            ' One row can count toward up to three totals: its own store, the 99998 designated
            ' total and the 99999 grand total. The first two need the store to be selected; the
            ' grand total takes every row.
            If FncTenpo_Check(intTenpo) = True Then

                subData_Syori_発注_Item(intTenpo, dROW)

            End If
        End If
        '--指定集計対象
        If gblnSiteiTenpo = True Then
            If FncTenpo_Check(intTenpo) = True Then

                subData_Syori_発注_Item(99998, dROW)

            End If
        End If
        '--合計対象
        If gblnAllTenpo = True Then

            subData_Syori_発注_Item(99999, dROW)

        End If

    End Sub
    ''' <summary>
    ''' 発注明細行追加処理
    ''' </summary>
    ''' <param name="intTenpo"></param>
    ''' <param name="dROW"></param>
    ''' <remarks></remarks>
    Private Sub subData_Syori_発注_Item(ByVal intTenpo As Integer, ByVal dROW As DataRow)

        Dim intMaker As Integer
        Dim intType As Integer

        Dim RowM As DataRow
        Dim objFindSub(1) As Object

        intMaker = CInt(dROW("MAKER"))
        ' Type 1 to 9 picks the ten-day period that holds NDATE; a date outside all nine periods
        ' gives 0.
        intType = FncDateType_Get(CInt(dROW("NDATE")))

        '--検索キー指定
        objFindSub(0) = intTenpo
        objFindSub(1) = intMaker
        ' Rows.Find with two values needs gdtbMain's primary key to be TENPO then MAKER, in that
        ' order, so each store and maker pair keeps one accumulating row.
        RowM = gdtbMain.Rows.Find(objFindSub)

        'テーブルにデーターが無かった場合新規追加
        If RowM Is Nothing Then

            ' The new row is filled before it is added, so its numeric columns must start with
            ' non-null defaults, or CDec on DBNull in subData_Syori_Item throws.
            RowM = gdtbMain.NewRow

            RowM.Item("TENPO") = intTenpo
            RowM.Item("MAKER") = intMaker

            subData_Syori_Item(RowM, dROW, intType)

            gdtbMain.Rows.Add(RowM)

        Else

            subData_Syori_Item(RowM, dROW, intType)

        End If

    End Sub

    Private Sub subData_Syori_Item(ByRef RowM As DataRow, ByVal dROW As DataRow, ByVal intType As Integer)

        Dim decUkin As Decimal              '売単価

        Dim strHkosu As String              '発注数
        Dim strHukei As String              '発注金額計
        Dim strSkosu As String              '納品数
        Dim strSukei As String              '納品金額計
        Dim strZkosu As String              '残数
        Dim strZukei As String              '残金額計

        ' Column names carry the two-digit period, so type 4 updates HKOSU_04, HUKEI_04 and so on,
        ' while type 0 names the _00 columns.
        strHkosu = "HKOSU_" & Format(intType, "00")
        strHukei = "HUKEI_" & Format(intType, "00")
        strSkosu = "SKOSU_" & Format(intType, "00")
        strSukei = "SUKEI_" & Format(intType, "00")
        strZkosu = "ZKOSU_" & Format(intType, "00")
        strZukei = "ZUKEI_" & Format(intType, "00")

        decUkin = CDec(dROW("UKIN"))

        ' Example: KOSU 10, SIKOSU 4 and UKIN 150 add 10 and 1500 to the ordered columns, 4 and
        ' 600 to the delivered columns, and 6 and 900 to the remainder columns. Quantities pass
        ' through CInt, so they are taken as whole numbers.
        RowM.Item(strHkosu) = CDec(RowM.Item(strHkosu)) + CDec(CInt(dROW("KOSU")))
        RowM.Item(strHukei) = CDec(RowM.Item(strHukei)) + (CDec(CInt(dROW("KOSU"))) * decUkin)

        RowM.Item(strSkosu) = CDec(RowM.Item(strSkosu)) + CDec(CInt(dROW("SIKOSU")))
        RowM.Item(strSukei) = CDec(RowM.Item(strSukei)) + (CDec(CInt(dROW("SIKOSU"))) * decUkin)

        ' The remainder is ordered minus delivered, which goes negative when more was delivered
        ' than ordered.
        RowM.Item(strZkosu) = CDec(RowM.Item(strZkosu)) + CDec(CInt(dROW("KOSU")) - CInt(dROW("SIKOSU")))
        RowM.Item(strZukei) = CDec(RowM.Item(strZukei)) + ((CInt(dROW("KOSU")) - CInt(dROW("SIKOSU"))) * decUkin)

        '発注数計
        RowM.Item("KOSU") = CDec(RowM.Item("KOSU")) + CInt(dROW("KOSU"))
        ' KOSU and UKEI total the ordered quantity and amount across all periods, unlike the
        ' per-period columns above.
        RowM.Item("UKEI") = CDec(RowM.Item("UKEI")) + (CInt(dROW("KOSU")) * decUkin)

    End Sub
    ''' <summary>
    ''' 指定された店舗が指定された店舗か判定する
    ''' </summary>
    ''' <param name="intTenpo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncTenpo_Check(ByVal intTenpo As Integer) _
                                                As Boolean

        Dim i As Integer
        Dim blnFlg As Boolean = False

        With gFrmプリント範囲
            ' Scans every entry without stopping, so if a code appears more than once the last
            ' entry's selection flag wins; a code not in the list returns False.
            For i = 0 To .gFrm店舗選択.mintTenpo_Max - 1
                If .gFrm店舗選択.mudtTENPO_SET(i).intCd = intTenpo Then

                    blnFlg = .gFrm店舗選択.mudtTENPO_SET(i).blnTSEL

                End If
            Next
        End With

        Return blnFlg

    End Function
    ''' <summary>
    ''' DateDataから該当区分No.を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncDateType_Get(ByVal intNdate As Integer) _
                                                As Integer

        Dim intType As Integer = 0
        Dim ii As Integer

        ' Periods are checked from 1 upward, inclusive at both ends, and the first match wins;
        ' yyyyMMdd integers compare in date order.
        For ii = 1 To 9
            With gDateData(ii)
                If .intDateS <= intNdate And .intDateE >= intNdate Then
                    intType = ii
                    Exit For
                End If
            End With
        Next

        Return intType

    End Function
    ''' <summary>
    ''' プリント実行処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Fncプリント実行処理() _
                                                As Boolean

        Dim blnFlg As Boolean = True

        Dim intYYYYMMDD As Integer
        Dim strSort As String = " TENPO ,LANK "

        Dim dtbWork As DataTable
        Dim dtvView As DataView
        Dim drvView As DataRowView

        With gFrmプリント範囲
            ' Pbar(0) holds the step count of 6 and Pbar(1) the current step. Disp(6) is called
            ' after the bar values change and Disp(5) after the message changes.
            .CntFP.mcntFPintPbar(0) = 6
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            'メッセージ出力
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = (.mstrMsg_1)
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            '基本チェックボックスからグローバルデーターにセット
            Call SubRBox_CBox_Set()

            gblnItemTenpo = .chk1_1.Checked        '店舗計対象
            gblnSiteiTenpo = .chk1_2.Checked        '指定集計計対象
            gblnAllTenpo = .chk1_3.Checked        '合計対象

            ' CInt throws if the rank box is empty or not numeric.
            gintLank = CInt(.txt委託From.Text)          'ランク指定

            '各ワークテーブルのクリア()
            gdtbMain.Clear()
            ' All four work tables are emptied so a rerun starts from zero totals.
            gdtbWork.Clear()
            gdtbWorkM.Clear()
            gdtbPrint.Clear()

            '集計日付範囲の取得(開始日付)
            intYYYYMMDD = CInt(Replace(.txt年月From.Text, "/", "")) * 100 + 1

            ' The start is the first day of the month entered as yyyy/MM, built as yyyyMM*100+1.
            With gobj日付管理
                .mint週開始 = gintIni週開始曜日
                .mint期首 = gint期首
                .mint締日 = gint締日

                '日付関連ロード
                .mintStartDate = intYYYYMMDD

                ' The end is the first day two months later, matching the three months split by
                ' subgdtbDate_table_Set.
                .mintEndDate = CInt(Format(CDate(Format(intYYYYMMDD, "0000/00/00")).AddMonths(2), "yyyyMMdd"))

                Call .Fnc日付範囲取得()
                Call .Fnc年月範囲取得()

                ' The month range is read back after both range calls. gDateData must then be
                ' filled before any row is classified by FncDateType_Get.
                gintDateS = .mintStart月日付        '開始日付のセット
                gintDateE = .mintEnd月日付          '終了日付のセット

                '9区分の開始日付と終了日付を求める
                Call subgdtbDate_table_Set()

            End With

            '発注情報を集計テーブルに取得
            If blnFlg = True Then
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)
                Call .CntFP.Refresh()

                ' Only this fetch can turn blnFlg False, and every later step runs only while it
                ' stays True.
                blnFlg = Fncデーター取得_発注()

            End If

            If blnFlg = True Then
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)
                Call .CntFP.Refresh()
                '発注データーをメーカー集計する
                Call subgdtbmain_Maker_syori()
            End If

            If blnFlg = True Then
                .CntFP.mcntFPintPbar(1) = 4
                .CntFP.cntsubFP_Disp(6)
                Call .CntFP.Refresh()

                '出力前にソート処理をかける
                With gdtbMain

                    dtvView = .DefaultView
                    ' Clone copies the schema, including the key, but no rows. Importing rows in
                    ' view order gives a table stored in TENPO then LANK order.
                    dtbWork = .Clone

                    dtvView.Sort = strSort

                    For Each drvView In dtvView
                        dtbWork.ImportRow(drvView.Row)
                    Next

                End With

                gdtbMain.Clear()
                ' The old table is cleared before gdtbMain is pointed at the sorted copy.
                gdtbMain = dtbWork
            End If

            If blnFlg = True Then
                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(6)
                Call .CntFP.Refresh()

                '新マスタにセット
                Call subgdtbmain_To_gdtbPrint()

            End If


            If blnFlg = True Then
                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(6)
                Call .CntFP.Refresh()

                ' An empty result shows message 15 and moves focus back to an input box, but the
                ' function still returns True. mdecRec_Cnt is what shows there is nothing to
                ' print.
                mdecRec_Cnt = gdtbMain.Rows.Count()
                If mdecRec_Cnt = 0 Then
                    With gobjCommDB
                        If .FncGET_MSG(15, 15) = True Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    If .txt店舗From.Enabled = True Then
                        .txt店舗From.Focus()
                    Else
                        .txt日付From.Focus()
                    End If
                    .CntFP.mcntFPintPbar(1) = 0
                    .CntFP.cntsubFP_Disp(6)
                End If

            End If

            ' Runs whether or not the steps succeeded, resetting the bar and clearing the message.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            Call .CntFP.Refresh()

        End With

        Return blnFlg

    End Function
    ''' <summary>
    ''' 9区分の日付をセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subgdtbDate_table_Set()

        Dim dtsData As Date

        With gFrmプリント範囲

            ' Each of the three months is split into days 1 to 10, 11 to 20 and 21 to 31. Period n
            ' falls in month (n-1)\3 after the start and part (n-1) Mod 3, so period 5 is days 11
            ' to 20 of the second month.
            dtsData = CDate(Format(CInt(Replace(.txt年月From.Text, "/", "")) * 100 + 1, "0000/00/00"))


            gDateData(1).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(1).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 1
            gDateData(1).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 10

            gDateData(2).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(2).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 11
            gDateData(2).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 20

            gDateData(3).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(3).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 21
            ' Day 31 ends every month's last period because values are only compared as yyyyMMdd
            ' integers, so any real last day still falls inside period 3, 6 or 9.
            gDateData(3).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 31

            ' Each month is recomputed from the first day with AddMonths, so Date arithmetic
            ' handles the change of year.
            dtsData = CDate(Format(CInt(Replace(.txt年月From.Text, "/", "")) * 100 + 1, "0000/00/00")).AddMonths(1)

            gDateData(4).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(4).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 1
            gDateData(4).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 10

            gDateData(5).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(5).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 11
            gDateData(5).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 20

            gDateData(6).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(6).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 21
            gDateData(6).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 31

            dtsData = CDate(Format(CInt(Replace(.txt年月From.Text, "/", "")) * 100 + 1, "0000/00/00")).AddMonths(2)

            gDateData(7).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(7).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 1
            gDateData(7).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 10

            gDateData(8).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(8).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 11
            gDateData(8).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 20

            gDateData(9).intYYYYMM = CInt(Format(dtsData, "yyyyMM"))
            gDateData(9).intDateS = CInt(Format(dtsData, "yyyyMM")) * 100 + 21
            gDateData(9).intDateE = CInt(Format(dtsData, "yyyyMM")) * 100 + 31

        End With

    End Sub

    '======================================================================================
    '   PDFファイルの出力処理
    '======================================================================================
    Private Function subPDFFile_Out() _
                            As Integer

        Dim intSts As Integer                               'ステータス

        '----------------------------------------------
        'ファイル出力処理
        '----------------------------------------------
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        ' The title and file name drop both full-width and half-width spaces from gHeaderTitle,
        ' and the file name adds the program ID and .PDF. The CSV write settings of gobjCommDB are
        ' filled with the PDF values.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        '既にファイルが存在している場合、削除するかメッセージ表示する
        gobjCommDB.pfcCSV_Write_Main()
        ' The status is read after the write routine returns. Each value selects its message code
        ' (29, 21, 22 or 20) and is also returned to the caller.
        intSts = gobjCommDB.mintCSV_Write_Status

        'ファイルパスが設定されていない場合
        Select Case intSts
            Case 0
                'メッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = (.mstrMsg_1)
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                'ファイルが存在している場合
            Case 1
                'メッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = (.mstrMsg_1)
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                '行追加モードの場合CSV出力タイプご判定
            Case 2
                'メッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = (.mstrMsg_1)
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            ' Any other status, including negative values, shows message 20.
            Case Else
                'メッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = (.mstrMsg_1)
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select
        Return intSts
    End Function

End Class
