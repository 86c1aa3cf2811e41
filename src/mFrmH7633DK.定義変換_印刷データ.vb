' Turns split definition records into the form's global definition arrays, and builds the
' per-store printed summary table from the main data table. Each conversion routine takes a string
' array and copies its elements into one slot of a global structure array; all except the command
' routine skip element 0. The print build runs in a fixed order. It sorts gdtbMain, registers each
' store and maker pair once in gdtbWorkM, gives each maker a page and one of eight columns,
' creates a blank row skeleton for every store page in gdtbPrint, adds each main row's nine period
' values into detail, subtotal and total rows, and finally re-sorts gdtbPrint. The order-data
' fetch configures and shows the detail monitor form and, unless cancelled, passes its result to
' the main-table conversion.
Option Strict Off
Option Explicit On

Partial Public Class mFrmH7633DK
	Inherits System.Windows.Forms.Form

#Region "ラジオボタン項目定義変換処理 Shift_JIS ⇒ Byte ⇒ Shift_JIS"

    '   機能資料項目定義変換処理（

    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Element 0 is not read. Elements 1 to 6 give the group's flag, caption and bounds, and
        ' each of the eight options then takes four consecutive elements (enabled flag, X, Y,
        ' trimmed caption), so option n starts at element 4n+3; for example, option 3 uses
        ' elements 15 to 18. The array needs at least 39 elements or the indexing fails.
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            ' The enabled flag goes through CBool, so any nonzero number, including 2, counts as
            ' enabled; the value 2 also marks the option as selected below.
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = Trim(strData(10))
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = Trim(strData(14))
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = Trim(strData(18))
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = Trim(strData(22))
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = Trim(strData(26))
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = Trim(strData(30))
            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = Trim(strData(34))
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = Trim(strData(38))
        End With

        ' Only the first option whose flag element equals 2 is marked selected, and later options
        ' holding 2 are ignored. If no flag is 2, nothing is marked. This routine only sets the
        ' _Chk fields to True and never clears them, so a flag set by an earlier fill of the same
        ' slot stays. The flag elements must be numeric because CInt is applied.
        If CInt(strData(7)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm1_Chk = True
        ElseIf CInt(strData(11)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm2_Chk = True
        ElseIf CInt(strData(15)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm3_Chk = True
        ElseIf CInt(strData(19)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm4_Chk = True
        ElseIf CInt(strData(23)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm5_Chk = True
        ElseIf CInt(strData(27)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
        ElseIf CInt(strData(31)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm7_Chk = True
        ElseIf CInt(strData(35)) = 2 Then
            gudtラジオボックス項目Data(intI).mblnchkNm8_Chk = True
        End If

    End Sub
#End Region

#Region "各項目定義変換処理 Shift_JIS ⇒ Byte ⇒ Shift_JIS"
    '   各項目定義変換処理 （Byte To Unicode) 

    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Element 0 is not read; elements 1 to 18 fill the item definition for slot intI.
        With gudt項目Data(intI)
            .mstrName = Trim(strData(1))
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            ' Element 12 is only converted when the item flag is 1. For any other flag the value
            ' is forced to 0, so element 12 need not be numeric then.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If
            ' Slots 16, 25 and 26 keep their initial range as trimmed text. Every other slot
            ' converts elements 13 and 14 to Long, so those elements must be numeric there. The
            ' field pair that is not chosen is left untouched.
            Select Case intI
                Case 16, 25, 26
                    .mstrInitFrom = Trim(strData(13))
                    .mstrInitTo = Trim(strData(14))
                Case Else
                    .mlngInitFrom = CLng(strData(13))
                    .mlngInitTo = CLng(strData(14))
            End Select
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With

    End Sub

#End Region

#Region "Command項目定義変換処理 Shift_JIS ⇒ Byte ⇒ Shift_JIS"
    '   Command項目定義変換処理（Byte To Unicode)

    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim I As Integer
        ' Command text is stored one slot up: element 0 goes to gudtCommandData(1) and element 4
        ' to slot 5. Elements after 4 are ignored, and a shorter array leaves the remaining slots
        ' unchanged.
        For I = 0 To strData.GetUpperBound(0)
            Select Case I
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub
#End Region

#Region "帳票ヘッダー項目定義変換処理 Shift_JIS ⇒ Byte ⇒ Shift_JIS"
    '   帳票ヘッダー項目定義変換処理（

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Elements 1 to 30 become header captions 1 to 30 as they are, not trimmed as in the other
        ' routines; element 0 is not read.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub
#End Region

#Region "Subtotal Rep Maker"
    ''' <summary>
    ''' Drives the whole print build, and the called routines must run in this order because each
    ''' reads the table the previous one filled. gdtbMain and gdtbPrint are both physically
    ''' reordered: their rows are copied in sorted view order into an empty clone, which is then
    ''' swapped in, so later index-based loops see the sorted rows.
    ''' </summary>
    Private Sub subgdtbmain_To_gdtbPrint()
        Dim dtvData As DataView
        Dim dtbMain As DataTable
        Dim dtvPrint As DataView
        Dim dtbPrint As DataTable
        Dim drvData As DataRowView

        dtvData = gdtbMain.DefaultView
        dtbMain = gdtbMain.Clone
        ' Sorting by store first keeps all rows of a store next to each other, which
        ' SubWorkMaker_Set relies on. The order within a store decides the order in which makers
        ' receive page columns.
        dtvData.Sort = "TENPO , LANK "          '2009/12/13 "CODE" ⇒ "LANK"
        For Each drvData In dtvData
            dtbMain.ImportRow(drvData.Row)
        Next
        ' The old table is emptied, and the global now refers to the sorted copy, which has the
        ' same schema and keys through Clone.
        gdtbMain.Clear()
        gdtbMain = dtbMain

        Call SubWorkMaker_Create()
        Call SubWorkMaker_Set()

        Call SubPrint_Create()
        Call SubMain_To_Print_Main()


        dtvPrint = gdtbPrint.DefaultView
        dtbPrint = gdtbPrint.Clone
        ' This order groups each store page's rows by month key and then row number, so detail
        ' rows come before the row 99 subtotal of the same month, and the total row keyed 999999
        ' comes after every smaller month value.
        dtvPrint.Sort = " TENPO , PAGE , MONTH , GYO "
        For Each drvData In dtvPrint
            dtbPrint.ImportRow(drvData.Row)
        Next
        gdtbPrint.Clear()
        gdtbPrint = dtbPrint


    End Sub

    ''' <summary>
    ''' Collects one gdtbWorkM row per distinct store and maker pair in gdtbMain, in
    ''' first-appearance order, looking up the maker name once per pair. Rows.Find needs a primary
    ''' key on gdtbWorkM matching this two-element key, and pairs already present are skipped. PAGE
    ''' and POS start at 0 and are filled in by SubWorkMaker_Set.
    ''' </summary>
    Private Sub SubWorkMaker_Create()
        Dim intXI As Integer
        Dim intTenpo As Integer
        Dim intMaker As Integer
        Dim drwXM As DataRow
        Dim drwM As DataRow
        Dim objKey(1) As Object

        For intXI = 0 To gdtbMain.Rows.Count - 1
            drwM = gdtbMain.Rows(intXI)
            intTenpo = drwM("TENPO")
            intMaker = drwM("Maker")
            objKey(0) = intTenpo
            objKey(1) = intMaker
            drwXM = gdtbWorkM.Rows.Find(objKey)
            If drwXM Is Nothing Then
                drwXM = gdtbWorkM.NewRow()
                drwXM("TENPO") = intTenpo
                drwXM("MAKER") = intMaker
                drwXM("NAME") = gFncメーカー名称取得(intMaker)
                drwXM("PAGE") = 0
                drwXM("POS") = 0

                gdtbWorkM.Rows.Add(drwXM)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Gives each maker a page and a column position within its store, with positions running 1 to
    ''' 8 and the ninth maker of a store starting a new page. For example, a store with 10 makers
    ''' gets page 1 positions 1 to 8, then page 2 positions 1 and 2. A store change is detected by
    ''' comparing with the previous row and restarts at page 1 position 1, so rows of the same store
    ''' must be adjacent.
    ''' </summary>
    Private Sub SubWorkMaker_Set()
        Dim intXI As Integer
        Dim intTenpo As Integer, intBTenpo As Integer = 0
        Dim intPage As Integer
        Dim intPos As Integer
        Dim drwXM As DataRow

        For intXI = 0 To gdtbWorkM.Rows.Count - 1
            drwXM = gdtbWorkM.Rows(intXI)
            intTenpo = drwXM("TENPO")
            If intTenpo <> intBTenpo Then
                intPage = 1
                intPos = 1
            End If
            drwXM("PAGE") = intPage
            drwXM("POS") = intPos
            intPos += 1

            If intPos > 8 Then
                intPage += 1
                intPos = 1
            End If

            intBTenpo = intTenpo

        Next

    End Sub
    ''' <summary>
    ''' Builds the print skeleton once per store page. The page's first detail row (first period
    ''' month, row 1) acts as the marker, so later makers on an already built page cause no new
    ''' rows.
    ''' </summary>
    Private Sub SubPrint_Create()
        Dim intXI As Integer
        Dim intTenpo As Integer
        Dim intPage As Integer
        Dim drwXM As DataRow
        Dim drwP As DataRow
        Dim objKey(3) As Object

        For intXI = 0 To gdtbWorkM.Rows.Count - 1
            drwXM = gdtbWorkM.Rows(intXI)
            intTenpo = drwXM("TENPO")
            intPage = drwXM("PAGE")
            objKey(0) = intTenpo
            objKey(1) = intPage
            objKey(2) = gDateData(1).intYYYYMM
            objKey(3) = 1
            drwP = gdtbPrint.Rows.Find(objKey)
            If drwP Is Nothing Then
                SubPrint_Create_New(intTenpo, intPage)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds 13 rows for one store page. Nine detail rows numbered 1 to 9 each take the month of the
    ''' gDateData entry with the same index and a day-range label that repeats every three rows.
    ''' Three subtotal rows numbered 99 follow for the months of gDateData 1, 4 and 7, then one
    ''' total row with month 999999.
    ''' </summary>
    Private Sub SubPrint_Create_New(ByVal intTenpo As Integer, ByVal intPage As Integer)
        Dim intMI As Integer
        Dim drwP As DataRow
        Dim objKey(3) As Object

        For intMI = 1 To 9
            drwP = gdtbPrint.NewRow()
            drwP("TENPO") = intTenpo
            drwP("PAGE") = intPage
            ' Later lookups look for rows 1 to 3 under the month of gDateData(1), rows 4 to 6
            ' under gDateData(4) and rows 7 to 9 under gDateData(7). A detail row is therefore
            ' reached only when its own gDateData entry holds that same month value.
            drwP("MONTH") = gDateData(intMI).intYYYYMM
            drwP("GYO") = intMI
            Select Case intMI
                Case 1, 4, 7
                    drwP("NAME") = "　１～１０"
                Case 2, 5, 8
                    drwP("NAME") = "１１～２０"
                Case Else
                    drwP("NAME") = "２１～月末"
            End Select
            gdtbPrint.Rows.Add(drwP)
        Next

        drwP = gdtbPrint.NewRow()
        drwP("TENPO") = intTenpo
        drwP("PAGE") = intPage
        drwP("MONTH") = gDateData(1).intYYYYMM
        drwP("GYO") = 99
        drwP("NAME") = "小計"
        gdtbPrint.Rows.Add(drwP)

        drwP = gdtbPrint.NewRow()
        drwP("TENPO") = intTenpo
        drwP("PAGE") = intPage
        drwP("MONTH") = gDateData(4).intYYYYMM
        drwP("GYO") = 99
        drwP("NAME") = "小計"
        gdtbPrint.Rows.Add(drwP)

        drwP = gdtbPrint.NewRow()
        drwP("TENPO") = intTenpo
        drwP("PAGE") = intPage
        drwP("MONTH") = gDateData(7).intYYYYMM
        drwP("GYO") = 99
        drwP("NAME") = "小計"
        gdtbPrint.Rows.Add(drwP)

        drwP = gdtbPrint.NewRow()
        drwP("TENPO") = intTenpo
        drwP("PAGE") = intPage
        drwP("MONTH") = 999999
        drwP("GYO") = 99
        drwP("NAME") = "合計"
        gdtbPrint.Rows.Add(drwP)

    End Sub
    ''' <summary>
    ''' Posts every gdtbMain row into the print table through its store and maker work row. A main
    ''' row with no work entry is skipped rather than raising an error.
    ''' </summary>
    Private Sub SubMain_To_Print_Main()
        Dim intMI As Integer
        Dim drwM As DataRow
        Dim drwW As DataRow
        Dim objKey(1) As Object

        For intMI = 0 To gdtbMain.Rows.Count - 1
            drwM = gdtbMain.Rows(intMI)
            objKey(0) = CInt(drwM("TENPO"))
            objKey(1) = CInt(drwM("MAKER"))
            drwW = gdtbWorkM.Rows.Find(objKey)
            If drwW Is Nothing Then Continue For
            SubMain_To_Print_Item(drwM, drwW)
        Next

    End Sub
    ''' <summary>
    ''' Finds the page marker row from the work row's store and page and writes the maker's column
    ''' header there. Then, for each of the nine periods, it adds the main row's values into that
    ''' period's detail row, its month's subtotal row and the page total row. Any row that cannot be
    ''' found is skipped silently.
    ''' </summary>
    Private Sub SubMain_To_Print_Item(ByVal RowM As DataRow, ByVal RowWM As DataRow)
        Dim intMI As Integer
        Dim intMaker As Integer
        Dim objKey(3) As Object
        Dim drwP As DataRow

        objKey(0) = CInt(RowWM("TENPO"))
        objKey(1) = CInt(RowWM("PAGE"))
        objKey(2) = gDateData(1).intYYYYMM
        objKey(3) = 1

        drwP = gdtbPrint.Rows.Find(objKey)
        If drwP Is Nothing Then
        Else
            ' Maker codes 999999998 and 999999999 are printed with code 0 but keep their looked-up
            ' name. The header is rewritten with the same values for every main row of the same
            ' maker, so the repeats change nothing.
            Select Case CInt(RowWM("MAKER"))
                Case 999999998, 999999999
                    intMaker = 0
                Case Else
                    intMaker = CInt(RowWM("MAKER"))
            End Select

            ' POS selects which of the eight column groups (suffix _01 to _08) the maker occupies;
            ' a POS outside 1 to 8 writes no header.
            Select Case CInt(RowWM("POS"))
                Case 1
                    drwP("FLAG_01") = 1
                    drwP("MAKER_01") = intMaker
                    drwP("MNM_01") = CStr(RowWM("NAME"))
                Case 2
                    drwP("FLAG_02") = 1
                    drwP("MAKER_02") = intMaker
                    drwP("MNM_02") = CStr(RowWM("NAME"))
                Case 3
                    drwP("FLAG_03") = 1
                    drwP("MAKER_03") = intMaker
                    drwP("MNM_03") = CStr(RowWM("NAME"))
                Case 4
                    drwP("FLAG_04") = 1
                    drwP("MAKER_04") = intMaker
                    drwP("MNM_04") = CStr(RowWM("NAME"))
                Case 5
                    drwP("FLAG_05") = 1
                    drwP("MAKER_05") = intMaker
                    drwP("MNM_05") = CStr(RowWM("NAME"))
                Case 6
                    drwP("FLAG_06") = 1
                    drwP("MAKER_06") = intMaker
                    drwP("MNM_06") = CStr(RowWM("NAME"))
                Case 7
                    drwP("FLAG_07") = 1
                    drwP("MAKER_07") = intMaker
                    drwP("MNM_07") = CStr(RowWM("NAME"))
                Case 8
                    drwP("FLAG_08") = 1
                    drwP("MAKER_08") = intMaker
                    drwP("MNM_08") = CStr(RowWM("NAME"))
            End Select
        End If

        ' objKey(0) and objKey(1) keep the store and page, while objKey(2) and objKey(3) are
        ' rewritten for each lookup. Each case sets the month again before its detail lookup, so
        ' the 999999 used for the total row does not carry into the next period. Example: period 5
        ' of a maker at POS 2 adds its _05 values into the _02 columns of detail row 5, of the row
        ' 99 for the gDateData(4) month, and of the 999999 total row.
        For intMI = 1 To 9
            Select Case intMI
                Case 1, 2, 3
                    objKey(2) = gDateData(1).intYYYYMM
                    objKey(3) = intMI
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
                    '累計
                    objKey(3) = 99
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
                    '合計
                    objKey(2) = 999999
                    objKey(3) = 99
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If

                Case 4, 5, 6
                    objKey(2) = gDateData(4).intYYYYMM
                    objKey(3) = intMI
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
                    '累計
                    objKey(3) = 99
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
                    '合計
                    objKey(2) = 999999
                    objKey(3) = 99
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If


                Case 7, 8, 9
                    objKey(2) = gDateData(7).intYYYYMM
                    objKey(3) = intMI
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
                    '累計
                    objKey(3) = 99
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
                    '合計
                    objKey(2) = 999999
                    objKey(3) = 99
                    drwP = gdtbPrint.Rows.Find(objKey)
                    If drwP Is Nothing Then
                    Else
                        SubMain_To_Print_GO(RowM, drwP, CInt(RowWM("POS")), intMI)
                    End If
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Adds six value columns from the main row into the print row. The source column suffix is the
    ''' period number intI and the destination suffix is the maker position intPos. For example,
    ''' intI 7 with intPos 3 adds HKOSU_07 into HKOSU_03, and the same for the other five columns.
    ''' Both sides go through CDec, so each destination cell must already hold a number before the
    ''' first addition.
    ''' </summary>
    Private Sub SubMain_To_Print_GO(ByVal RowM As DataRow, ByRef RowP As DataRow, ByVal intPos As Integer, ByVal intI As Integer)
        Dim strHKOSU, strSKOSU, strZKOSU As String
        Dim strPrintHKOSU, strPrintSKOSU, strPrintZKOSU As String
        Dim strPrintHUKEI, strPrintSUKEI, strPrintZUKEI As String
        Dim strHUKEI, strSUKEI, strZUKEI As String

        strPrintHKOSU = "HKOSU_" + Format(intPos, "00")
        strPrintSKOSU = "SKOSU_" + Format(intPos, "00")
        strPrintZKOSU = "ZKOSU_" + Format(intPos, "00")
        strPrintHUKEI = "HUKEI_" + Format(intPos, "00")
        strPrintSUKEI = "SUKEI_" + Format(intPos, "00")
        strPrintZUKEI = "ZUKEI_" + Format(intPos, "00")
        strHKOSU = "HKOSU_" + Format(intI, "00")
        strSKOSU = "SKOSU_" + Format(intI, "00")
        strZKOSU = "ZKOSU_" + Format(intI, "00")
        strHUKEI = "HUKEI_" + Format(intI, "00")
        strSUKEI = "SUKEI_" + Format(intI, "00")
        strZUKEI = "ZUKEI_" + Format(intI, "00")

        RowP(strPrintHKOSU) = CDec(RowP(strPrintHKOSU)) + CDec(RowM(strHKOSU))
        RowP(strPrintSKOSU) = CDec(RowP(strPrintSKOSU)) + CDec(RowM(strSKOSU))
        RowP(strPrintZKOSU) = CDec(RowP(strPrintZKOSU)) + CDec(RowM(strZKOSU))
        RowP(strPrintHUKEI) = CDec(RowP(strPrintHUKEI)) + CDec(RowM(strHUKEI))
        RowP(strPrintSUKEI) = CDec(RowP(strPrintSUKEI)) + CDec(RowM(strSUKEI))
        RowP(strPrintZUKEI) = CDec(RowP(strPrintZUKEI)) + CDec(RowM(strZUKEI))

    End Sub


#End Region


#Region "データ取得タイプ_発注"
    '**************************************************************************
    '機能　：データ取得　Type 発注
    '**************************************************************************
    Private Function Fncデーター取得_発注() As Boolean
        ' Starts as True and becomes False only if the monitor form reports a cancel.
        Fncデーター取得_発注 = True
        With gFrmモニター明細
            .subPara_new()
            .gintBaraType = 0
            .gintTABLE = 33

            '画面表示を抑制しデータセット
            .gblnGeT明細 = True
            .gblnGet合計 = False
            .gblnFrmDisp = True
            .gblnSort = False

            'モニター明細　共通項目
            subモニター明細_共通項目作成()

            '発行日付範囲
            .gPara基本(26).blnWhereFlag = True
            ' The bounds come from gintDateS and gintDateE, so both must be set before this fetch
            ' runs.
            .gPara基本(26).lngFrom = gintDateS
            .gPara基本(26).lngTo = gintDateE

            'データ項目
            .gPara取得M(3).blnGetFlag = True       'メーカー
            .gPara取得M(8).blnGetFlag = True       '数量
            .gPara取得M(11).blnGetFlag = True      '金額
            '小計必要
            .gPara取得M(20).blnGetFlag = True      'タイプ(台、箱)
            .gPara取得M(18).blnGetFlag = True      '伝票区分
            .gPara取得M(25).blnGetFlag = True      '消化

            ' ShowDialog blocks until the monitor form closes. Its gblnCancel flag then decides
            ' whether the fetched data is converted into the main table with mode 1.
            .ShowDialog()
            If .gblnCancel Then
                Fncデーター取得_発注 = False
            Else
                Call subdtbData_To_dtbMain_Syori(1)
            End If

        End With
    End Function

#End Region

    
End Class
