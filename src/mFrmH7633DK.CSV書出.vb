' Exports the monitor detail table as a CSV file, and separately copies the season selection into
' the detail form's filter. subＣＳＶ書出処理 drives the export. It asks gobjCommDB for a destination
' through pfcCSV_Write_Main, then calls fncCSV_Write_Head, which writes a title line and hands on
' to fncCSV_Write_Title for further header rows, and finally calls fncCSV_Write_Item for one line
' per gdtbMain row whose MAKER is below 999999999. Each step runs only if the one before returned
' True, and a failed write stops the chain after showing message 20. The last three header rows
' and every data row carry 95 comma-terminated fields, so the header blocks line up over nine
' period blocks, three subtotals and one total of seven columns each.
Option Strict Off
Option Explicit On

Partial Public Class mFrmH7633DK
    Inherits System.Windows.Forms.Form

#Region "季節選択処理"
    ''' <summary>
    ''' Rebuilds gFrmモニター明細's season list from the season selection form. Each entry whose blnSEL is
    ''' True has its intCd appended in order, and mintKISETU_Free_MAX ends as the number appended.
    ''' Example: with flags False, True, True, the list gets the second and third codes and the
    ''' count is 2. With nothing selected the list stays empty and the count is 0, while the where
    ''' flag and mblnKisetuFree are still set True.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計_M()

        Dim intKISETU_MAX As Integer = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        With gFrmモニター明細

            Dim i As Integer
            Dim j As Integer

            ' j holds the last filled index, so it starts at -1 and the count is always j + 1.
            j = -1
            .gPara基本(30).blnWhereFlag = True
            ' ReDim to -1 leaves an empty array, so codes from a previous selection do not
            ' survive.
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For i = 0 To intKISETU_MAX - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(i).blnSEL = True Then
                    j = j + 1
                    .mintKISETU_Free_MAX = j + 1
                    ' Preserve keeps the codes already copied while the array grows by one slot.
                    ReDim Preserve .mudtKISETU_SET(j)
                    .mudtKISETU_SET(j) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(i).intCd
                End If
            Next

        End With

    End Sub
#End Region

    ''' <summary>
    ''' Shows message 26, then sets the dialog's title, folder, default file name and filter before
    ''' pfcCSV_Write_Main runs. The file name is the header title with full-width and half-width
    ''' spaces removed, plus an underscore, gstrPGMID and .csv. For example, a title "月報 表" with id
    ''' "X1" gives "月報表_X1.csv".
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim intStatus As Integer

        With gobjCommDB

            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When the ini flag is 1, the dialog starts in the folder of the last successful export,
        ' which is saved after a complete write further down.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        '***　ＣＳＶ書き込み処理 ***
        gobjCommDB.pfcCSV_Write_Main()
        intStatus = gobjCommDB.mintCSV_Write_Status

        ' Only status 0 leads to writing. Statuses 1 and 2 and any other value each just show
        ' their own message: 21, 23 or 20.
        Select Case intStatus
            Case 0
                ' Items are written only after the head and all title rows succeed. A failure in
                ' either has already shown its own message box, so nothing more is done here.
                If fncCSV_Write_Head() = True Then

                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB

                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If

                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Stored only after every row was written, so a failed export keeps the
                        ' previous folder as the next default.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    Else
                    End If
                Else
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

    End Sub

    ''' <summary>
    ''' Writes the first line, which is the cleaned header title followed by the program id in
    ''' brackets, and then the title rows. This call passes False as the second argument and adds
    ''' its own vbCrLf, unlike every later row, which passes True. Returns False if either part
    ''' fails, after showing message 20 for its own failure.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strMSG As String = ""

        fncCSV_Write_Head = True

        strMSG = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strMSG) = True Then

            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If

    End Function

    ''' <summary>
    ''' Writes four header rows, each only while the previous one succeeded, and returns whether all
    ''' did. Row one holds the item name, with asterisks turned into spaces, and the from-month
    ''' text. The next three rows each have four label columns, then 91 columns in 13 blocks of
    ''' seven that match the data rows.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim strMSG As String
        Dim i As Integer
        Dim j As Integer

        strMSG = ""
        strMSG = strMSG & Replace(gFrmプリント範囲.gudt項目Data(2).mstrName, "*", " ") & ","
        strMSG = strMSG & gFrmプリント範囲.txt年月From.Text
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMSG) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If

        If fncCSV_Write_Title = True Then
            strMSG = ""
            With gudt帳票ヘッダー項目Data(1)
                strMSG = strMSG & "" & ","
                strMSG = strMSG & "" & ","
                strMSG = strMSG & "" & ","
                strMSG = strMSG & .mstrHeaderNm1 & ","
                ' Each month label fills 28 columns: the four seven-column blocks under that month
                ' (three ten-day periods and their subtotal). gDateData indices 1, 4 and 7 supply
                ' the three months, and Format turns an int such as 202403 into "2024年03月".
                For i = 1 To 28
                    strMSG = strMSG & Format(gDateData(1).intYYYYMM, "0000年00月") & ","
                Next
                For i = 1 To 28
                    strMSG = strMSG & Format(gDateData(4).intYYYYMM, "0000年00月") & ","
                Next
                For i = 1 To 28
                    strMSG = strMSG & Format(gDateData(7).intYYYYMM, "0000年00月") & ","
                Next
                ' The seven blank fields sit over the final total block.
                For i = 1 To 7
                    strMSG = strMSG & "" & ","
                Next
            End With

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMSG) = True Then
                fncCSV_Write_Title = True
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Title = False
            End If
        End If

        If fncCSV_Write_Title = True Then
            strMSG = ""
            With gudt帳票ヘッダー項目Data(1)
                strMSG = strMSG & "" & ","
                strMSG = strMSG & "" & ","
                strMSG = strMSG & "" & ","
                strMSG = strMSG & .mstrHeaderNm2 & ","
                ' Each of the three months repeats the three ten-day period labels and 小計, seven
                ' columns apiece. That gives 84 columns before the seven 合計 columns.
                For j = 1 To 3
                    For i = 1 To 7
                        strMSG = strMSG & "１～１０" & ","
                    Next
                    For i = 1 To 7
                        strMSG = strMSG & "１１～２０" & ","
                    Next
                    For i = 1 To 7
                        strMSG = strMSG & "２１～月末" & ","
                    Next
                    For i = 1 To 7
                        strMSG = strMSG & "小計" & ","
                    Next
                Next

                For i = 1 To 7
                    strMSG = strMSG & "合計" & ","
                Next

            End With

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMSG) = True Then
                fncCSV_Write_Title = True
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Title = False
            End If
        End If

        If fncCSV_Write_Title = True Then
            strMSG = ""
            With gudt帳票ヘッダー項目Data(2)
                strMSG = strMSG & .mstrHeaderNm1 & ","
                strMSG = strMSG & .mstrHeaderNm2 & ","
                strMSG = strMSG & .mstrHeaderNm3 & ","
                strMSG = strMSG & .mstrHeaderNm4 & ","
            End With

            With gudt帳票ヘッダー項目Data(1)
                ' The 13 blocks are 9 periods plus 3 subtotals plus 1 total. The order inside a
                ' block (the Nm4 and Nm5 quantity/amount pairs, then Nm7, then the Nm6 pair)
                ' matches the order in which fncCSV_Write_Item writes the H pair, the S pair, the
                ' ratio and the Z pair.
                For i = 1 To 13
                    strMSG = strMSG & .mstrHeaderNm4 & "(数量)" & ","
                    strMSG = strMSG & .mstrHeaderNm4 & "(金額)" & ","
                    strMSG = strMSG & .mstrHeaderNm5 & "(数量)" & ","
                    strMSG = strMSG & .mstrHeaderNm5 & "(金額)" & ","
                    strMSG = strMSG & .mstrHeaderNm7 & ","
                    strMSG = strMSG & .mstrHeaderNm6 & "(数量)" & ","
                    strMSG = strMSG & .mstrHeaderNm6 & "(金額)" & ","
                Next
            End With

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMSG) = True Then
                fncCSV_Write_Title = True
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Title = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes one CSV line per qualifying gdtbMain row. It returns False at the first failed write,
    ''' after showing message 20, and leaves the remaining rows unwritten. An empty table writes no
    ''' lines and returns True.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim j As Integer
        Dim i As Integer

        Dim dRow As DataRow
        Dim strHKOSU As String
        Dim strHUKEI As String
        Dim strSKOSU As String
        Dim strSUKEI As String
        Dim strZKOSU As String
        Dim strZUKEI As String
        Dim strMSG As String = ""

        ' Index 0 is the running subtotal for the current group of three periods and is zeroed
        ' after each subtotal block. Index 1 accumulates all nine periods for the total block.
        Dim curHKOSU_Syo(1) As Decimal
        Dim curHUKEI_Syo(1) As Decimal
        Dim curSKOSU_Syo(1) As Decimal
        Dim curSUKEI_Syo(1) As Decimal
        Dim curZKOSU_Syo(1) As Decimal
        Dim curZUKEI_Syo(1) As Decimal

        fncCSV_Write_Item = True

        For j = 0 To gdtbMain.Rows.Count - 1 Step 1
            dRow = gdtbMain.Rows.Item(j)

            Select Case CInt(dRow("MAKER"))
                ' Rows whose MAKER is 999999999 or more fall to the empty Case Else and are not
                ' written.
                Case Is < 999999999

                    strMSG = ""

                    '店舗コード
                    strMSG = strMSG & Format(CInt(dRow("TENPO")), "0") & ","
                    '店舗名
                    Select Case CInt(dRow("TENPO"))
                        ' TENPO 99999 and 99998 get fixed labels instead of a lookup through
                        ' gFnc店舗名称取得.
                        Case 99999
                            strMSG = strMSG & "店舗合計" & ","
                        Case 99998
                            strMSG = strMSG & "指定店合計" & ","
                        Case Else
                            strMSG = strMSG & gFnc店舗名称取得(CInt(dRow("TENPO"))) & ","
                    End Select
                    'メーカーコード
                    strMSG = strMSG & Format(CInt(dRow("MAKER")), "0") & ","
                    'メーカー名
                    strMSG = strMSG & gFncメーカー名称取得(CInt(dRow("MAKER"))) & ","

                    ' Both accumulators are reset for each row, so sums never carry over from the
                    ' previous line.
                    For i = 0 To 1
                        curHKOSU_Syo(i) = 0
                        curHUKEI_Syo(i) = 0
                        curSKOSU_Syo(i) = 0
                        curSUKEI_Syo(i) = 0
                        curZKOSU_Syo(i) = 0
                        curZUKEI_Syo(i) = 0
                    Next

                    For i = 1 To 9

                        ' Column names take a two-digit suffix. For example, i = 4 reads HKOSU_04,
                        ' HUKEI_04 and so on.
                        strHKOSU = "HKOSU_" & Format(i, "00")
                        strSKOSU = "SKOSU_" & Format(i, "00")
                        strZKOSU = "ZKOSU_" & Format(i, "00")
                        strHUKEI = "HUKEI_" & Format(i, "00")
                        strSUKEI = "SUKEI_" & Format(i, "00")
                        strZUKEI = "ZUKEI_" & Format(i, "00")

                        curHKOSU_Syo(0) += CDec(dRow(strHKOSU))
                        curHUKEI_Syo(0) += CDec(dRow(strHUKEI))
                        curSKOSU_Syo(0) += CDec(dRow(strSKOSU))
                        curSUKEI_Syo(0) += CDec(dRow(strSUKEI))
                        curZKOSU_Syo(0) += CDec(dRow(strZKOSU))
                        curZUKEI_Syo(0) += CDec(dRow(strZUKEI))

                        curHKOSU_Syo(1) += CDec(dRow(strHKOSU))
                        curHUKEI_Syo(1) += CDec(dRow(strHUKEI))
                        curSKOSU_Syo(1) += CDec(dRow(strSKOSU))
                        curSUKEI_Syo(1) += CDec(dRow(strSUKEI))
                        curZKOSU_Syo(1) += CDec(dRow(strZKOSU))
                        curZUKEI_Syo(1) += CDec(dRow(strZUKEI))

                        ' Quantity cells go through CInt and amounts through CDec, and both are
                        ' printed with no decimals.
                        strMSG = strMSG & Format(CInt(dRow(strHKOSU)), "0") & ","
                        strMSG = strMSG & Format(CDec(dRow(strHUKEI)), "0") & ","
                        strMSG = strMSG & Format(CInt(dRow(strSKOSU)), "0") & ","
                        strMSG = strMSG & Format(CDec(dRow(strSUKEI)), "0") & ","
                        ' The ratio is S quantity over H quantity as a whole percent, cut toward
                        ' zero by Fix. For example, S = 3 and H = 8 gives 37.5, which prints as
                        ' 37. If either is zero or negative the field is left empty, which also
                        ' avoids dividing by zero.
                        If CInt(dRow(strSKOSU)) > 0 And CInt(dRow(strHKOSU)) > 0 Then
                            strMSG = strMSG & Format(Fix(CDec(dRow(strSKOSU)) / CDec(dRow(strHKOSU)) * 100), "0") & ","
                        Else
                            strMSG = strMSG & "" & ","
                        End If
                        strMSG = strMSG & Format(CInt(dRow(strZKOSU)), "0") & ","
                        strMSG = strMSG & Format(CDec(dRow(strZUKEI)), "0") & ","

                        Select Case i
                            ' After periods 3, 6 and 9 a subtotal block follows, so each month's
                            ' three periods are followed by their sum, and the index-0 sums
                            ' restart for the next month.
                            Case 3, 6, 9

                                strMSG = strMSG & Format(curHKOSU_Syo(0), "0") & ","
                                strMSG = strMSG & Format(curHUKEI_Syo(0), "0") & ","
                                strMSG = strMSG & Format(curSKOSU_Syo(0), "0") & ","
                                strMSG = strMSG & Format(curSUKEI_Syo(0), "0") & ","
                                If curSKOSU_Syo(0) > 0 And curHKOSU_Syo(0) > 0 Then
                                    strMSG = strMSG & Format(Fix(curSKOSU_Syo(0) / curHKOSU_Syo(0) * 100), "0") & ","
                                Else
                                    strMSG = strMSG & "" & ","
                                End If
                                strMSG = strMSG & Format(curZKOSU_Syo(0), "0") & ","
                                strMSG = strMSG & Format(curZUKEI_Syo(0), "0") & ","

                                curHKOSU_Syo(0) = 0
                                curHUKEI_Syo(0) = 0
                                curSKOSU_Syo(0) = 0
                                curSUKEI_Syo(0) = 0
                                curZKOSU_Syo(0) = 0
                                curZUKEI_Syo(0) = 0

                        End Select

                    Next

                    ' The last seven columns total all nine periods. Their ratio is recomputed
                    ' from the summed quantities, not averaged from the period ratios.
                    strMSG = strMSG & Format(curHKOSU_Syo(1), "0") & ","
                    strMSG = strMSG & Format(curHUKEI_Syo(1), "0") & ","
                    strMSG = strMSG & Format(curSKOSU_Syo(1), "0") & ","
                    strMSG = strMSG & Format(curSUKEI_Syo(1), "0") & ","
                    If curSKOSU_Syo(1) > 0 And curHKOSU_Syo(1) > 0 Then
                        strMSG = strMSG & Format(Fix(curSKOSU_Syo(1) / curHKOSU_Syo(1) * 100), "0") & ","
                    Else
                        strMSG = strMSG & "" & ","
                    End If
                    strMSG = strMSG & Format(curZKOSU_Syo(1), "0") & ","
                    strMSG = strMSG & Format(curZUKEI_Syo(1), "0") & ","


                    ' The success branch is empty, so the loop simply moves on to the next row.
                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMSG) = True Then

                    Else
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) = True Then
                                MsgBox(.mstrMsg_1)
                            End If
                        End With
                        fncCSV_Write_Item = False
                        Exit Function
                    End If

                Case Else

            End Select

        Next j

    End Function

End Class
