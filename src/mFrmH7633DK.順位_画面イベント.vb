' Builds the data and parameters behind the print-range form's output, and reacts to that form's
' focus and button events. When an output button is clicked, subgFrmプリント範囲_Out first runs
' fnc実行条件チェック on the form's error flag and then runs the print processing. If records came back,
' it opens the report viewer in preview, print or PDF mode, or writes a CSV file instead.
' subgdtbmain_Maker_syori ranks gdtbMain rows within each store by sales and keeps the top
' gintLank rows; the rest go into per-store summary rows through subData_Syori_main. The other
' helpers copy the form's option controls into shared globals, and turn maker, season, store,
' department and supplier choices into the query parameters of gFrmモニター明細.
Partial Public Class mFrmH7633DK
    Inherits System.Windows.Forms.Form


    '------------------------------------------------------------------------------------------------
    '   ソート後データ    {mdtbMain（特殊キー版）  ==>  mdtbWork  ===>  mdtbMain}
    '------------------------------------------------------------------------------------------------
    Private Sub subgdtbmain_Maker_syori()

        Dim intRow As Integer
        Dim intLank As Integer
        Dim intTenpo, intBTenpo, intMAKER As Integer
        Dim prowWORK As DataRow
        Dim ProwM As DataRow
        Dim objKey(1) As Object
        Dim strSort As String
        Dim dataView_m, dataView_w As DataView
        Dim dTbl As DataTable

        ' Ranks rows within each store and rebuilds gdtbMain from the kept rows plus per-store
        ' summary rows. The rows are sorted into a clone and ranked there, then re-sorted into a
        ' second clone and imported back one at a time. For example, take gintLank = 2 and one
        ' store whose rows have UKEI 500, 300 and 200. Their ranks become 1, 2 and 3. Ranks 1 and
        ' 2 are copied unchanged, rank 3 is added into the MAKER 999999998 row, and all three are
        ' added into the MAKER 999999999 row.
        strSort = " TENPO ,UKEI Desc , KOSU Desc "

        dataView_m = gdtbMain.DefaultView
        ' Clone copies the structure only, with no rows. So the sorted view's rows are imported
        ' one by one to turn the view's order into the actual row order of a table.
        dTbl = gdtbMain.Clone

        dataView_m.Sort = strSort
        For Each drv_m As DataRowView In dataView_m
            dTbl.ImportRow(drv_m.Row)
        Next

        ' gdtbMain is emptied but keeps its columns and key, so the rows imported and added below
        ' land in the same table. gdtbWork's old rows are dropped before the variable is pointed
        ' at the sorted copy.
        gdtbMain.Clear()
        gdtbWork.Clear()

        gdtbWork = dTbl

        intBTenpo = 0
        ' intLank restarts at 1 whenever TENPO differs from the previous row, so the rows must
        ' already be grouped by store, which the sort guarantees. Within a store, rank 1 is the
        ' highest UKEI, and ties go to the higher KOSU.
        For intRow = 0 To gdtbWork.Rows.Count - 1
            prowWORK = gdtbWork.Rows(intRow)
            intTenpo = CInt(prowWORK.Item("TENPO"))

            If intTenpo <> intBTenpo Then intLank = 0
            intLank = intLank + 1
            prowWORK.Item("LANK") = intLank

            intBTenpo = intTenpo
        Next

        dataView_w = gdtbWork.DefaultView
        dTbl = gdtbWork.Clone

        ' The ranked rows are copied once more in store and rank order, so the loop below meets
        ' each store's rows from rank 1 upward.
        dataView_w.Sort = "TENPO , LANK "
        For Each drv_w As DataRowView In dataView_w
            dTbl.ImportRow(drv_w.Row)
        Next

        gdtbWork.Clear()

        gdtbWork = dTbl

        'gdtbWork の Tengo を指定して pRowMに 小計データをインポート
        For intRow = 0 To gdtbWork.Rows.Count - 1
            prowWORK = gdtbWork.Rows(intRow)

            ' A gintLank of 0 keeps every row as a detail row. Otherwise only ranks up to gintLank
            ' are imported as they are.
            If CInt(prowWORK.Item("LANK")) <= gintLank Or gintLank = 0 Then
                'ここに計が必要な時の処理
                gdtbMain.ImportRow(prowWORK)
            Else
                ' Rows past the cutoff do not appear on their own. They are summed into one row
                ' per store, keyed by MAKER 999999998 and given LANK 99999998.
                intMAKER = 999999998
                'ここに計が必要な時の処理
                objKey(0) = CInt(prowWORK.Item("TENPO"))
                objKey(1) = intMAKER       ' メーカーコードつき

                'メーカー　毎の小計
                ProwM = gdtbMain.Rows.Find(objKey)
                If ProwM Is Nothing Then
                    '文字システム小計追加
                    ProwM = gdtbMain.NewRow()

                    ProwM.Item("TENPO") = CInt(prowWORK.Item("TENPO"))
                    ProwM.Item("MAKER") = intMAKER
                    ProwM.Item("LANK") = 99999998

                    ' データの数量、金額加算  -- START
                    subData_Syori_main(ProwM, prowWORK)
                    ' データの数量、金額加算  -- E N D
                    gdtbMain.Rows.Add(ProwM)
                Else
                    ' データの数量、金額加算  -- START
                    subData_Syori_main(ProwM, prowWORK)
                    ' データの数量、金額加算  -- E N D
                End If
            End If

            ' Every row, kept or folded, is also added into a per-store total row keyed by MAKER
            ' 999999999 with LANK 99999999. That row therefore holds the store's full sums
            ' whatever gintLank is.
            intMAKER = 999999999

            '全計
            objKey(0) = CInt(prowWORK.Item("TENPO"))
            objKey(1) = intMAKER        ' メーカーコードつき

            ProwM = gdtbMain.Rows.Find(objKey)
            If ProwM Is Nothing Then

                '文字システム小計追加
                ProwM = gdtbMain.NewRow()

                ProwM.Item("TENPO") = CInt(prowWORK.Item("TENPO"))
                ProwM.Item("MAKER") = intMAKER
                ProwM.Item("LANK") = 99999999

                ' データの数量、金額加算  -- START
                subData_Syori_main(ProwM, prowWORK)
                ' データの数量、金額加算  -- E N D
                gdtbMain.Rows.Add(ProwM)
            Else
                ' データの数量、金額加算  -- START

                subData_Syori_main(ProwM, prowWORK)
                ' データの数量、金額加算  -- E N D

            End If
        Next

    End Sub


    ''' <summary>
    ''' Adds RowW's six amount columns into RowM for each of the nine numbered periods. Column names
    ''' are a prefix plus a two-digit index; intLOOP = 3 gives "HKOSU_03" through "ZUKEI_03". For a
    ''' row just made by NewRow, the current values are the column defaults. Those columns therefore
    ''' need numeric defaults, not nulls, for the first CDec to succeed.
    ''' </summary>
    Private Sub subData_Syori_main(ByRef RowM As DataRow, ByVal RowW As DataRow)

        Dim intLOOP As Integer
        Dim strHKOSU, strSKOSU As String
        Dim strHUKEI, strSUKEI As String
        Dim strZKOSU, strZUKEI As String

        For intLOOP = 1 To 9
            ' データの数量、金額加算  -- START
            strHKOSU = "HKOSU_" + Format(intLOOP, "00")
            strSKOSU = "SKOSU_" + Format(intLOOP, "00")
            strZKOSU = "ZKOSU_" + Format(intLOOP, "00")
            strHUKEI = "HUKEI_" + Format(intLOOP, "00")
            strSUKEI = "SUKEI_" + Format(intLOOP, "00")
            strZUKEI = "ZUKEI_" + Format(intLOOP, "00")

            RowM(strHKOSU) = CDec(RowM(strHKOSU)) + CDec(RowW(strHKOSU))
            RowM(strHUKEI) = CDec(RowM(strHUKEI)) + CDec(RowW(strHUKEI))
            RowM(strSKOSU) = CDec(RowM(strSKOSU)) + CDec(RowW(strSKOSU))
            RowM(strSUKEI) = CDec(RowM(strSUKEI)) + CDec(RowW(strSUKEI))
            RowM(strZKOSU) = CDec(RowM(strZKOSU)) + CDec(RowW(strZKOSU))
            RowM(strZUKEI) = CDec(RowM(strZUKEI)) + CDec(RowW(strZUKEI))
        Next
    End Sub

    '************************************************
    '   初期処理
    '************************************************

    Private Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲


        End With

    End Sub
    ''' <summary>
    ''' Gets the print-range form ready for a fresh display. The year-month From box is set to the
    ''' current month as "yyyy/MM", then the form's store free-selection routine runs.
    ''' </summary>
    Private Sub gFrmプリント範囲_Disp_New_Go()

        With gFrmプリント範囲


            ' 初期処理
            .txt年月From.Text = Format(Now, "yyyy/MM")

            .Sub店舗自由選択()

        End With


    End Sub

    '************************************************
    '   テキストフィールドの入力チェック
    '************************************************
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case (e)
            Case 109
        End Select
    End Sub

    '************************************************
    '   テキストフィールドの入力チェック
    '************************************************
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲

            Select Case (e)

            End Select

        End With
    End Sub
    '************************************************
    '   テキストフィールドのフォーカスアウト処理
    '************************************************
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' Returns quietly when the print-range form does not exist. mblnChk_Cancel acts as a
        ' one-shot skip: when it is set, this focus-out does no checking and the flag is cleared,
        ' so the next focus-out is handled.
        If gFrmプリント範囲 Is Nothing Then Exit Sub
        With gFrmプリント範囲

            If .mblnChk_Cancel Then
                .mblnChk_Cancel = False
                Exit Sub
            End If

            ' The flag is cleared on this path as well, so an old cancel request cannot suppress a
            ' later focus-out.
            .mblnChk_Cancel = False

            Select Case (e)

            End Select
        End With
    End Sub

    '************************************************
    '   ラジオ1クリック処理
    '************************************************
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case (e)
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5
        End Select

    End Sub

    '************************************************
    '   ラジオ2クリック処理
    '************************************************
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case (e)
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5
        End Select

    End Sub

    '************************************************
    '   ラジオ3クリック処理
    '************************************************
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case (e)
                Case 1

                Case 2

                Case 3

                Case 4

                Case 5

                Case 6

                Case 7

                Case 8


            End Select

        End With
    End Sub

    '************************************************
    '   チェック1クリック処理
    '************************************************
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case (e)

                Case 1
                    If .chk1_1.Checked = True Then

                    Else

                    End If

                Case 2

                Case 3

                Case 4

                Case 5

                Case 6

                Case 7

                Case 8

            End Select
        End With
    End Sub

    '************************************************
    '   チェック2クリック処理
    '************************************************
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case (e)

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6

            Case 7

            Case 8

        End Select
    End Sub

    '************************************************
    '   チェック3クリック処理
    '************************************************
    Public Sub gFrmプリント範囲_Chk3Chg(ByVal e As Integer)

        Select Case (e)

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6

            Case 7

            Case 8

        End Select
    End Sub

    '************************************************
    '   ボタンフォーカスイン処理
    '************************************************

    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        ' mintBakGot_e remembers the code of the last control that took focus, so focusing the
        ' same control again does nothing. Codes 104 and 105 load the maker or season
        ' free-selection list. While mblnMakerFree_Get or mblnKisetuFree_Get stays True, later
        ' focuses skip that load.
        If mintBakGot_e = e Then Exit Sub

        mintBakGot_e = e

        With gFrmプリント範囲

            Select Case (e)
                Case 104 '  メーカー
                    If mblnMakerFree_Get = True Then Exit Sub
                    .Subメーカー自由選択()
                    mblnMakerFree_Get = True

                Case 105 '  季節
                    If mblnKisetuFree_Get = True Then Exit Sub
                    .Sub季節自由選択()
                    mblnKisetuFree_Get = True
            End Select

        End With
    End Sub
    '************************************************
    '   ボタンクリック処理
    '************************************************

    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' Dispatches the print-range form's buttons by code. The progress bar and message line are
        ' reset first so no earlier status lingers. The report viewer is created up front, but
        ' only the preview, print and PDF branches show it, and only when data was found.
        Dim objRpt As New mFrmRptPrint
        Dim ret As Integer

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case (e)
                Case 17 '部門ランク設定

                    Dim obj As New FrmH7633DK_設定
                    obj.ShowDialog()
                    obj = Nothing
                    ' After the modal settings dialog closes, the form's status display is
                    ' refreshed with mode 1.
                    .CntFP.cntsubFP_Disp(1)


                Case 1 ' 閉じる

                    ' Copies the staff value held by the print-range form into this form's field
                    ' before both forms close.
                    glngIni担当者 = .glngIni担当者

                    .Close()
                    Me.Close()

                Case 3 ' クリア

                    .txt日付From.SelectAll()

                Case 5  'プレビュー

                    ' Each output path follows the same order. The condition check runs, then
                    ' Fncプリント実行処理 gathers the data and sets mdecRec_Cnt. The viewer opens only
                    ' when at least one record came back, and gintPrintType tells it the mode: 1
                    ' preview, 2 print, 3 PDF.
                    If fnc実行条件チェック() Then


                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            gintPrintType = 1
                            objRpt.ShowDialog()
                            objRpt = Nothing

                        End If

                    End If

                Case 6  '印刷

                    If fnc実行条件チェック() Then


                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            gintPrintType = 2
                            objRpt.ShowDialog()
                            objRpt = Nothing

                        End If

                    End If

                Case 7  'PDF

                    If fnc実行条件チェック() Then


                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                ' Message 28 is put in the status line before subPDFFile_Out runs.
                                ' The viewer opens in PDF mode only when that call returns 0.
                                If .FncGET_MSG(28, 28) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ret = subPDFFile_Out()

                            If ret = 0 Then
                                gintPrintType = 3
                                objRpt.ShowDialog()
                                objRpt = Nothing
                            End If
                        Else
                            ' With no records, the status message is blanked and redisplayed
                            ' instead of opening anything.
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If

                Case 8 'CSV出力

                    If fnc実行条件チェック() Then


                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            ' CSV output writes the file directly; the report viewer is not used.
                            subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If

            End Select

        End With

        e = 0
    End Sub

    ''' <summary>
    ''' Returns True unless the print-range form's mblnERR_On is set. In that case message 17 is
    ''' fetched into the status line, if available, and displayed, and False stops the output.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True
        With gFrmプリント範囲
            If .mblnERR_On Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With
    End Function

    ''' <summary>
    ''' Takes a snapshot of the print-range form's option controls into shared globals. Everything
    ''' is reset first, so a group whose mintFlag is not 1 reads as 0 or False. Each radio group's
    ''' type is the number of the first checked button, counting 1 to 8, or 0 when none is checked.
    ''' </summary>
    Private Sub SubRBox_CBox_Set()
        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0

        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False

        gblnChk3_Flag1 = False
        gblnChk3_Flag2 = False
        gblnChk3_Flag3 = False
        gblnChk3_Flag4 = False
        gblnChk3_Flag5 = False
        gblnChk3_Flag6 = False
        gblnChk3_Flag7 = False
        gblnChk3_Flag8 = False

        With gFrmプリント範囲

            If .gudtラジオボックス項目Data(1).mintFlag = 1 Then

                If .rbn1_1.Checked = True Then
                    gintRbn1_Type = 1
                ElseIf .rbn1_2.Checked = True Then
                    gintRbn1_Type = 2
                ElseIf .rbn1_3.Checked = True Then
                    gintRbn1_Type = 3
                ElseIf .rbn1_4.Checked = True Then
                    gintRbn1_Type = 4
                ElseIf .rbn1_5.Checked = True Then
                    gintRbn1_Type = 5
                ElseIf .rbn1_6.Checked = True Then
                    gintRbn1_Type = 6
                ElseIf .rbn1_7.Checked = True Then
                    gintRbn1_Type = 7
                ElseIf .rbn1_8.Checked = True Then
                    gintRbn1_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then

                If .rbn2_1.Checked = True Then
                    gintRbn2_Type = 1
                ElseIf .rbn2_2.Checked = True Then
                    gintRbn2_Type = 2
                ElseIf .rbn2_3.Checked = True Then
                    gintRbn2_Type = 3
                ElseIf .rbn2_4.Checked = True Then
                    gintRbn2_Type = 4
                ElseIf .rbn2_5.Checked = True Then
                    gintRbn2_Type = 5
                ElseIf .rbn2_6.Checked = True Then
                    gintRbn2_Type = 6
                ElseIf .rbn2_7.Checked = True Then
                    gintRbn2_Type = 7
                ElseIf .rbn2_8.Checked = True Then
                    gintRbn2_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(3).mintFlag = 1 Then

                If .rbn3_1.Checked = True Then
                    gintRbn3_Type = 1
                ElseIf .rbn3_2.Checked = True Then
                    gintRbn3_Type = 2
                ElseIf .rbn3_3.Checked = True Then
                    gintRbn3_Type = 3
                ElseIf .rbn3_4.Checked = True Then
                    gintRbn3_Type = 4
                ElseIf .rbn3_5.Checked = True Then
                    gintRbn3_Type = 5
                ElseIf .rbn3_6.Checked = True Then
                    gintRbn3_Type = 6
                ElseIf .rbn3_7.Checked = True Then
                    gintRbn3_Type = 7
                ElseIf .rbn3_8.Checked = True Then
                    gintRbn3_Type = 8
                End If
            End If


            ' Each checkbox sets its own flag independently, so any combination of the eight can
            ' be True.
            If .gudtチェックボックス項目Data(1).mintFlag = 1 Then

                If .chk1_1.Checked = True Then gblnChk1_Flag1 = True
                If .chk1_2.Checked = True Then gblnChk1_Flag2 = True
                If .chk1_3.Checked = True Then gblnChk1_Flag3 = True
                If .chk1_4.Checked = True Then gblnChk1_Flag4 = True
                If .chk1_5.Checked = True Then gblnChk1_Flag5 = True
                If .chk1_6.Checked = True Then gblnChk1_Flag6 = True
                If .chk1_7.Checked = True Then gblnChk1_Flag7 = True
                If .chk1_8.Checked = True Then gblnChk1_Flag8 = True
            End If

            If .gudtチェックボックス項目Data(2).mintFlag = 1 Then

                If .chk2_1.Checked = True Then gblnChk2_Flag1 = True
                If .chk2_2.Checked = True Then gblnChk2_Flag2 = True
                If .chk2_3.Checked = True Then gblnChk2_Flag3 = True
                If .chk2_4.Checked = True Then gblnChk2_Flag4 = True
                If .chk2_5.Checked = True Then gblnChk2_Flag5 = True
                If .chk2_6.Checked = True Then gblnChk2_Flag6 = True
                If .chk2_7.Checked = True Then gblnChk2_Flag7 = True
                If .chk2_8.Checked = True Then gblnChk2_Flag8 = True
            End If


            If .gudtチェックボックス項目Data(3).mintFlag = 1 Then

                If .chk3_1.Checked = True Then gblnChk3_Flag1 = True
                If .chk3_2.Checked = True Then gblnChk3_Flag2 = True
                If .chk3_3.Checked = True Then gblnChk3_Flag3 = True
                If .chk3_4.Checked = True Then gblnChk3_Flag4 = True
                If .chk3_5.Checked = True Then gblnChk3_Flag5 = True
                If .chk3_6.Checked = True Then gblnChk3_Flag6 = True
                If .chk3_7.Checked = True Then gblnChk3_Flag7 = True
                If .chk3_8.Checked = True Then gblnChk3_Flag8 = True
            End If


        End With

    End Sub

    ''' <summary>
    ''' Turns the maker condition (item 8) and the season condition (item 19) into gFrmモニター明細's
    ''' gPara基本 entries 8 and 30. A flag of 0 adds no condition, and flags 10 or 11 use the
    ''' free-selection list. Any other flag uses the From and To text boxes.
    ''' </summary>
    Private Sub subモニター明細_共通項目作成()

        With gFrmモニター明細

            '項目設定----------------------------------------------------------------------------
            'メーカーコード
            If Not (gudt項目Data(8).mintFlag = 0) Then
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計_M()
                Else
                    ' From 0 with To at or above 999999999 means the full range, so no where flag
                    ' is set. The texts go through CLng, so they must hold numbers. When
                    ' mintToTxtFlag is not 1, only From is used, giving a single-value range; From
                    ' 123 gives 123 to 123.
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True

                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If
                End If
            End If

            '季節
            If Not (gudt項目Data(19).mintFlag = 0) Then
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計_M()
                Else
                    ' Same rule for season, with an upper limit of 9999. The result goes into
                    ' parameter entry 30, not 19.
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 9999 Then
                    Else
                        .gPara基本(30).blnWhereFlag = True

                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(30).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(30).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(30).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(30).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    '************************************************************
    '   モニター明細_店舗 範囲＆自由　選択→　集計条件"00000"
    '   へ変換
    '   引数：なし         戻り値：なし
    '************************************************************
    Private Sub sub店舗_範囲_To_集計_M()


        ' Copies the codes of the selected stores into gFrmモニター明細.mudtTENPO_SET as a compact
        ' array. ReDim to -1 empties the array, intRec holds the last filled index, and
        ' mintTENPO_Free_MAX holds the count. For example, if stores at positions 1 and 3 of 4 are
        ' selected, the array gets two codes and the count is 2. The where and free flags are set
        ' even when nothing is selected, leaving the count at 0.
        Dim intRec As Integer
        Dim intLOOP, intMax As Integer

        intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrmモニター明細
            intRec = -1
            .gPara基本(3).blnWhereFlag = True
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0

            .mblnTenpoFree = True

            For intLOOP = 0 To intMax - 1

                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLOOP).blnTSEL Then

                    intRec = intRec + 1
                    .mintTENPO_Free_MAX = intRec + 1
                    ReDim Preserve .mudtTENPO_SET(intRec)
                    .mudtTENPO_SET(intRec) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLOOP).intCd

                End If
            Next
        End With

    End Sub

    '************************************************************
    '   モニター明細_部門　範囲＆自由　選択→　集計条件"00000"
    '           へ変換
    '   引数：なし         戻り値：なし
    '************************************************************
    Private Sub sub部門_範囲_To_集計_M()

        ' Department version of the same compaction. Selected codes from the department picker go
        ' into mudtBUMON_SET, the count goes into mintBUMON_Free_MAX, and parameter entry 6 is
        ' flagged.
        Dim intRec As Integer
        Dim intLOOP, intMax As Integer

        intMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrmモニター明細
            intRec = -1
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0

            .mblnBumonFree = True

            For intLOOP = 0 To intMax - 1

                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intLOOP).blnBSEL Then

                    intRec = intRec + 1
                    .mintBUMON_Free_MAX = intRec + 1
                    ReDim Preserve .mudtBUMON_SET(intRec)
                    .mudtBUMON_SET(intRec) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intLOOP).intCd

                End If
            Next
        End With

    End Sub

    '************************************************************
    '   モニター明細_仕入先 範囲＆自由　選択→　集計条件"00000"
    '           へ変換
    '   引数：なし         戻り値：なし
    '************************************************************
    Private Sub sub仕入先_範囲_To_集計_M()

        ' Supplier version of the same compaction. Entries whose blnSEL is True go into
        ' mudtSIIRE_SET, the count goes into mintSIIRE_Free_MAX, and parameter entry 7 is flagged.
        Dim intRec As Integer
        Dim intLOOP, intMax As Integer

        intMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrmモニター明細
            intRec = -1
            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0

            .mblnSiireFree = True

            For intLOOP = 0 To intMax - 1

                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLOOP).blnSEL Then

                    intRec = intRec + 1
                    .mintSIIRE_Free_MAX = intRec + 1
                    ReDim Preserve .mudtSIIRE_SET(intRec)
                    .mudtSIIRE_SET(intRec) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLOOP).intCd

                End If
            Next
        End With

    End Sub

    '************************************************************
    '   メーカー範囲＆自由　選択→　集計条件"00000"
    '           へ変換
    '   引数：なし         戻り値：なし
    '************************************************************
    Private Sub subメーカー_範囲_To_集計_M()

        ' Maker version of the same compaction, which subモニター明細_共通項目作成 calls when the maker flag
        ' is 10 or 11. Selected codes go into mudtMAKER_SET, the count goes into
        ' mintMAKER_Free_MAX, and parameter entry 8 is flagged.
        Dim intRec As Integer
        Dim intLOOP, intMax As Integer

        intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrmモニター明細
            intRec = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0

            .mblnMakerFree = True

            For intLOOP = 0 To intMax - 1

                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLOOP).blnSEL Then

                    intRec = intRec + 1
                    .mintMAKER_Free_MAX = intRec + 1
                    ReDim Preserve .mudtMAKER_SET(intRec)
                    .mudtMAKER_SET(intRec) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLOOP).intCd

                End If
            Next
        End With

    End Sub

End Class
