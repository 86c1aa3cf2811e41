Option Strict Off
Option Explicit On
Imports System.Globalization
Imports Npgsql

Namespace Global.cls共通処理

    '======================================================================================
    '   プリント範囲（印字条件の入力ダイアログ）
    '   画面は呼出し側が設定した画面定義（gudt項目Data・チェック／ラジオの定義）から Load 時に作る。
    '   各入力欄の番号は 99 + mintIndex（例：ブランド 104、季節 105）でイベントに渡す。
    '======================================================================================
    Public Class Frmプリント範囲
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Raised on each Shown just before Frmプリント範囲_Disp_New_Go, so handlers of this event run
        ''' before those of that one.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        ''' <summary>
        ''' Carries the function key number 1 to 24, with Shift adding 12, and is raised only for
        ''' keys whose Fkey entry is True.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' The Integer passed with TxtIn, Txtchg, Got and Lost is 99 plus the mintIndex of the item
        ''' behind the text box or button.
        ''' </summary>
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        ''' <summary>
        ''' The Rbn events carry the Tag (1 to 8) of the radio button that became checked. The Chk
        ''' events carry the check box's Tag on both checking and unchecking.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk3chg(ByVal e As Integer)

        Public mstr画面定義_File As String
        ''' <summary>
        ''' Items 1 to 28 are read on Load, so the caller must fill this with an upper bound of at
        ''' least 28 first. mintFlag 1 builds a heading with input boxes, 10 or 11 builds a heading
        ''' with a free-selection button, and other values build nothing.
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        ''' <summary>
        ''' Entries 1 to 3 are read here and in the radio array below. Each becomes a group of eight
        ''' buttons when its mintFlag is 1.
        ''' </summary>
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudtCommandData() As udtCommandData
        ''' <summary>
        ''' Indexed 1 to 24 by function key number; entry 0 is never read.
        ''' </summary>
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' True while at least one input box failed its last check; it is recomputed from mlstERR
        ''' after every check.
        ''' </summary>
        Public mblnERR_On As Boolean
        Public PblnRbn2_Date_Syori As Boolean
        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB.clsCommDB
        ''' <summary>
        ''' Taken from the settings value on the first Load, where CLng throws if it is not numeric.
        ''' It is replaced by the number entered after key 13.
        ''' </summary>
        Public glngIni担当者 As Long

        Public CntHP As New cntHaedPanel86.cntHeadPanel86
        Public CntFP As New cntFkeyPanel86.cntFkeyPanel86

        ''' <summary>
        ''' Fixed boxes exist for items 1, 2, 3 and 13 (From only) and 8 and 19 (From and To), so
        ''' the caller can read them directly. Every other item gets fresh boxes, reachable only
        ''' through Controls by name, such as txtItem5From.
        ''' </summary>
        Public txt店舗From, txt年月From, txt日付From, txt委託From As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom, txtメーカーTo, txt季節From, txt季節To As New NnsTextBox.NnsTextBox

        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8 As New CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As New CheckBox
        Public chk3_1, chk3_2, chk3_3, chk3_4, chk3_5, chk3_6, chk3_7, chk3_8 As New CheckBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8 As New RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8 As New RadioButton
        Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As New RadioButton

        ''' <summary>
        ''' These dialogs live as long as this form and keep their arrays, so checks made in one
        ''' opening remain for the next and for the caller to read.
        ''' </summary>
        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrmメーカー選択 As New Frmメーカー選択
        Public gFrm季節選択 As New Frm季節選択
        Public gFrm部門選択 As New Frm部門選択
        Public gFrm仕入選択 As New Frm仕入選択

        ''' <summary>
        ''' sub画面作成 adds controls and handlers without removing old ones, so this flag keeps a
        ''' second Load from building a duplicate screen.
        ''' </summary>
        Private mblnBuild As Boolean                                '画面作成済み
        ''' <summary>
        ''' Holds every box currently failing, so correcting one box does not clear mblnERR_On while
        ''' another is still wrong.
        ''' </summary>
        Private mlstERR As New List(Of NnsTextBox.NnsTextBox)        '入力エラー中の欄

#Region "コンストラクタ処理"
        Public Sub New()
            Me.ClientSize = New Size(800, 580)
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            ' Lets the form's KeyDown see F1 to F12 before the focused control does.
            Me.KeyPreview = True
            Me.StartPosition = FormStartPosition.CenterScreen

            CntHP.Location = New Point(0, 0)
            CntHP.TabStop = False
            CntFP.Location = New Point(2, 480)
            CntFP.TabStop = False
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)

            ' Panel key presses take the same path as keyboard keys, so the Fkey gate and the key
            ' 13 prompt apply to both.
            AddHandler CntFP.cntFkey_Down, AddressOf subFkey_Out
        End Sub
#End Region

#Region "公開処理"
        '********************************************************************************
        '*  機能：ファンクションキーの再表示
        '********************************************************************************
        Public Sub subFkey_Function()
            CntFP.cntsubFP_Disp(1)
        End Sub

        '********************************************************************************
        '*  機能：店舗・ブランド・季節の自由選択リストをマスタから作る（全件選択済み）
        '********************************************************************************
        Public Sub Sub店舗自由選択()
            ' Reads every store code in code order, resizes the dialog's array to the row count
            ' and marks all codes selected, discarding earlier choices. With no rows, ReDim to -1
            ' gives an empty array and the loop does nothing. mcnnMate must be open.
            Dim intCd() As Integer = gFrm店舗選択.fnc一覧読込(mcnnMate, "SELECT TENPO, TNAME FROM TENPO ORDER BY TENPO")
            Dim ii As Integer
            With gFrm店舗選択
                .mintTenpo_Max = intCd.Length
                ReDim .mudtTENPO_SET(.mintTenpo_Max - 1)
                For ii = 0 To .mintTenpo_Max - 1
                    .mudtTENPO_SET(ii).intCd = intCd(ii)
                    .mudtTENPO_SET(ii).blnTSEL = True
                Next
            End With
        End Sub

        Public Sub Subメーカー自由選択()
            ' Same pattern for the maker master. The array is built in the same row order as the
            ' dialog's display rows, which keeps entry i and row i on the same code.
            Dim intCd() As Integer = gFrmメーカー選択.fnc一覧読込(mcnnMate, "SELECT MAKER, MNAME FROM MAKER ORDER BY MAKER")
            Dim ii As Integer
            With gFrmメーカー選択
                .mintmaker_Max = intCd.Length
                ReDim .mudtmaker_SET(.mintmaker_Max - 1)
                For ii = 0 To .mintmaker_Max - 1
                    .mudtmaker_SET(ii).intCd = intCd(ii)
                    .mudtmaker_SET(ii).blnSEL = True
                Next
            End With
        End Sub

        Public Sub Sub季節自由選択()
            ' Same pattern for the season master.
            Dim intCd() As Integer = gFrm季節選択.fnc一覧読込(mcnnMate, "SELECT KISETU, KNAME FROM KISETU ORDER BY KISETU")
            Dim ii As Integer
            With gFrm季節選択
                .mintKisetu_Max = intCd.Length
                ReDim .mudtKISETU_SET(.mintKisetu_Max - 1)
                For ii = 0 To .mintKisetu_Max - 1
                    .mudtKISETU_SET(ii).intCd = intCd(ii)
                    .mudtKISETU_SET(ii).blnSEL = True
                Next
            End With
        End Sub
#End Region

#Region "画面作成"
        Protected Overrides Sub OnLoad(e As EventArgs)
            ' gobjCommDB must already hold loaded settings. Building before MyBase.OnLoad means
            ' handlers of the Load event already find every control.
            If Not mblnBuild Then
                glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
                sub画面作成()
                mblnBuild = True
            End If
            MyBase.OnLoad(e)
        End Sub

        Private Sub sub画面作成()
            Dim ii As Integer
            Dim intRight As Integer = 800
            Dim intBottom As Integer = 480

            ' Index 0 of gudt項目Data is never used; each item's mintFlag chooses what is built.
            For ii = 1 To 28
                Select Case gudt項目Data(ii).mintFlag
                    Case 1
                        sub項目作成(ii)
                    Case 10, 11
                        sub自由選択作成(ii)
                End Select
            Next

            ' Each call does nothing unless that definition's mintFlag is 1. The name passed
            ' becomes the GroupBox name and the prefix of its button names.
            subボックス作成(gudtチェックボックス項目Data(1), "gbxChk1", 1, {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8})
            subボックス作成(gudtチェックボックス項目Data(2), "gbxChk2", 2, {chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8})
            subボックス作成(gudtチェックボックス項目Data(3), "gbxChk3", 3, {chk3_1, chk3_2, chk3_3, chk3_4, chk3_5, chk3_6, chk3_7, chk3_8})
            subボックス作成(gudtラジオボックス項目Data(1), "gbxRbn1", 1, {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8})
            subボックス作成(gudtラジオボックス項目Data(2), "gbxRbn2", 2, {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8})
            subボックス作成(gudtラジオボックス項目Data(3), "gbxRbn3", 3, {rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8})

            ' 定義の位置がフッターの位置（480）より下に及ぶ時は、フッターを下げ画面を広げる
            For Each ctl As Control In Me.Controls
                ' Header and footer panels are skipped so only defined controls decide the size.
                ' Example: a control ending at Bottom 500 gives intBottom 504, so the footer moves
                ' from 480 to 504 and the client height becomes 504 plus the footer height; width
                ' never falls below 800.
                If ctl IsNot CntHP AndAlso ctl IsNot CntFP Then
                    intRight = Math.Max(intRight, ctl.Right + 4)
                    intBottom = Math.Max(intBottom, ctl.Bottom + 4)
                End If
            Next
            CntHP.Width = intRight
            CntFP.Top = intBottom
            ' Height comes from the footer's new bottom, so the whole footer panel stays inside
            ' the client area.
            Me.ClientSize = New Size(intRight, CntFP.Bottom)
        End Sub

        '--------------------------------------------------------------------------------
        '   入力項目（見出し・From・To・注記）
        '--------------------------------------------------------------------------------
        Private Sub sub項目作成(ByVal intI As Integer)
            Dim txtFrom As NnsTextBox.NnsTextBox = Nothing
            Dim txtTo As NnsTextBox.NnsTextBox = Nothing
            ' Default name prefix for items without a fixed field; item 5 gives txtItem5From.
            Dim strName As String = "txtItem" & intI
            Dim intX As Integer

            Select Case intI
                Case 1
                    txtFrom = txt店舗From : strName = "txt店舗"
                Case 2
                    txtFrom = txt年月From : strName = "txt年月"
                Case 3
                    txtFrom = txt日付From : strName = "txt日付"
                Case 8
                    txtFrom = txtメーカーFrom : txtTo = txtメーカーTo : strName = "txtメーカー"
                Case 13
                    txtFrom = txt委託From : strName = "txt委託"
                Case 19
                    txtFrom = txt季節From : txtTo = txt季節To : strName = "txt季節"
            End Select
            ' Items without fixed fields get new boxes here, and a To box is created even when
            ' mintToTxtFlag is not 1.
            If txtFrom Is Nothing Then txtFrom = New NnsTextBox.NnsTextBox
            If txtTo Is Nothing Then txtTo = New NnsTextBox.NnsTextBox

            With gudt項目Data(intI)
                sub見出し作成(intI)

                sub入力欄作成(txtFrom, intI, strName & "From", .mintPosX, .mlngInitFrom, .mstrInitFrom)
                ' intX tracks the right edge of the last box, so the "～", the To box and the note
                ' line up after it.
                intX = txtFrom.Right

                If .mintToTxtFlag = 1 Then
                    ' The "～" sits 4 px right of the From box, and the To box starts 24 px right
                    ' of it.
                    Me.Controls.Add(New Label With {.Text = "～", .AutoSize = True, .Location = New Point(intX + 4, txtFrom.Top + 3)})
                    sub入力欄作成(txtTo, intI, strName & "To", intX + 24, .mlngInitTo, .mstrInitTo)
                    intX = txtTo.Right
                Else
                    ' This To box is never added to Controls, so it gets no handlers and no input
                    ' check.
                    txtTo.Text = CStr(.mlngInitTo)          '画面に出さない To も上限を持つ（呼出し側が読む）
                End If

                ' The note goes 8 px past the last box, which is the To box when one is shown.
                If .mintNoteFlag <> 0 Then
                    Dim strNote As String = .mstrNoteContents.Trim()
                    Me.Controls.Add(New Label With {.Name = "lblNote" & intI, .Text = strNote, .AutoSize = True,
                                                    .Location = New Point(intX + 8, txtFrom.Top + 3)})
                End If
            End With
        End Sub

        Private Sub sub見出し作成(ByVal intI As Integer)
            Dim udt As udt項目Data = gudt項目Data(intI)
            ' The heading is a 160-px right-aligned label ending 4 px left of mintPosX, so a
            ' mintPosX below 164 pushes its left edge off the form.
            Me.Controls.Add(New Label With {.Name = "lblItem" & intI, .Text = udt.mstrName.Trim(), .AutoSize = False,
                                            .TextAlign = ContentAlignment.MiddleRight,
                                            .Location = New Point(udt.mintPosX - 164, udt.mintPosY), .Size = New Size(160, 19)})
        End Sub

        Private Sub sub入力欄作成(ByVal txt As NnsTextBox.NnsTextBox, ByVal intI As Integer, ByVal strName As String,
                                  ByVal intX As Integer, ByVal lngInit As Long, ByVal strInit As String)
            With gudt項目Data(intI)
                txt.Name = strName
                ' The item index in Tag is how fnc項目番号 and sub入力チェック find this box's definition.
                txt.Tag = intI
                txt.Location = New Point(intX, .mintPosY)
                ' Width is 10 plus 9 px per byte, counting at least 4 bytes. mintNnsMaxByte 6
                ' gives 64 px, while 0 gives 46 px and leaves MaxLength unchanged.
                txt.Size = New Size(10 + 9 * Math.Max(.mintNnsMaxByte, 4), 19)
                If .mintNnsMaxByte > 0 Then txt.MaxLength = .mintNnsMaxByte
                ' Tab order follows mintIndex, the same number the events report as 99 +
                ' mintIndex.
                txt.TabIndex = .mintIndex
                txt.TabStop = (.mintTabStop <> 0)

                ' 初期値：範囲の下限・上限（品番・カラー名称・サイズ名称は文字、年月は呼出し側が設定）
                Select Case intI
                    ' Item 2 starts empty and so fails the check until the caller fills it. Items
                    ' 16, 25 and 26 take text defaults, and all others show the numeric bound as
                    ' text.
                    Case 2
                        txt.Text = ""
                    Case 16, 25, 26
                        txt.Text = strInit
                    Case Else
                        txt.Text = CStr(lngInit)
                End Select
            End With

            ' Handlers are attached only after Text is set, so the initial value raises neither a
            ' check nor Frmプリント範囲_Txtchg.
            Me.Controls.Add(txt)
            AddHandler txt.Enter, AddressOf txt_Enter
            AddHandler txt.Leave, AddressOf txt_Leave
            AddHandler txt.TextChanged, AddressOf txt_TextChanged
            AddHandler txt.KeyDown, AddressOf txt_KeyDown
        End Sub

        '--------------------------------------------------------------------------------
        '   自由選択（見出しと、選択リストを開くボタン）
        '--------------------------------------------------------------------------------
        Private Sub sub自由選択作成(ByVal intI As Integer)
            Dim udt As udt項目Data = gudt項目Data(intI)
            ' Tag carries the item index that btn自由選択_Click dispatches on. The button is 28 px
            ' high and starts 4 px above the item's row.
            Dim btn As New Button With {.Name = "btnItem" & intI, .Tag = intI, .Text = "自由選択",
                                        .Location = New Point(udt.mintPosX, udt.mintPosY - 4), .Size = New Size(90, 28),
                                        .TabIndex = udt.mintIndex, .TabStop = (udt.mintTabStop <> 0)}

            sub見出し作成(intI)

            Me.Controls.Add(btn)
            AddHandler btn.Enter, AddressOf btn_Enter
            AddHandler btn.Leave, AddressOf btn_Leave
            AddHandler btn.Click, AddressOf btn自由選択_Click
        End Sub

        '--------------------------------------------------------------------------------
        '   チェックボックス群・ラジオボタン群
        '--------------------------------------------------------------------------------
        Private Sub subボックス作成(ByVal udt As udtボックス項目Data, ByVal strName As String, ByVal intGroup As Integer,
                                    ByVal btn() As ButtonBase)
            Dim gbx As GroupBox
            Dim ii As Integer

            If udt.mintFlag <> 1 Then Exit Sub

            With udt
                ' The eight numbered fields of each kind are gathered into arrays so that index ii
                ' drives button ii + 1.
                Dim blnFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag,
                                            .mblnchkNm5Flag, .mblnchkNm6Flag, .mblnchkNm7Flag, .mblnchkNm8Flag}
                Dim intX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X,
                                         .mintchkNm5_X, .mintchkNm6_X, .mintchkNm7_X, .mintchkNm8_X}
                Dim intY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y,
                                         .mintchkNm5_Y, .mintchkNm6_Y, .mintchkNm7_Y, .mintchkNm8_Y}
                Dim strNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4,
                                         .mstrchkNm5, .mstrchkNm6, .mstrchkNm7, .mstrchkNm8}
                Dim blnChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk,
                                           .mblnchkNm5_Chk, .mblnchkNm6_Chk, .mblnchkNm7_Chk, .mblnchkNm8_Chk}

                ' Tag holds the group number 1 to 3 that the CheckedChanged handlers use to pick
                ' the event. TabIndex 201 to 203 is shared by the check and radio group of the
                ' same number.
                gbx = New GroupBox With {.Name = strName, .Tag = intGroup, .Text = udt.mstrGbxNm.Trim(),
                                         .Location = New Point(udt.mintLocationX, udt.mintLocationY),
                                         .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight), .TabIndex = 200 + intGroup}

                ' 並び順に Checked を設定するので、ラジオで複数 _Chk の時は後の番号が残る（コマンド指定が勝つ）
                For ii = 0 To 7
                    ' The name derives from the group name: "gbxRbn2" becomes "rbn2", giving
                    ' "rbn2_1" to "rbn2_8".
                    btn(ii).Name = Replace(strName, "gbx", "").ToLower() & "_" & (ii + 1)
                    ' Tag 1 to 8 is the number passed with the Chk and Rbn events.
                    btn(ii).Tag = ii + 1
                    btn(ii).Text = strNm(ii)
                    btn(ii).AutoSize = True
                    btn(ii).Location = New Point(intX(ii), intY(ii))
                    ' A hidden button still gets its Checked value, so a caller reading it sees
                    ' the definition's setting.
                    btn(ii).Visible = blnFlag(ii)
                    btn(ii).TabIndex = ii
                    gbx.Controls.Add(btn(ii))
                    If TypeOf btn(ii) Is RadioButton Then
                        CType(btn(ii), RadioButton).Checked = blnChk(ii)
                    Else
                        CType(btn(ii), CheckBox).Checked = blnChk(ii)
                    End If
                Next
            End With

            ' Handlers are attached after the initial Checked values are set, so building the
            ' group raises no events.
            For ii = 0 To 7
                If TypeOf btn(ii) Is RadioButton Then
                    AddHandler CType(btn(ii), RadioButton).CheckedChanged, AddressOf rbn_CheckedChanged
                Else
                    AddHandler CType(btn(ii), CheckBox).CheckedChanged, AddressOf chk_CheckedChanged
                End If
            Next

            Me.Controls.Add(gbx)
        End Sub
#End Region

#Region "表示処理"
        Private Sub Frmプリント範囲_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            ' Both events are raised on every Shown, not only the first.
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub
#End Region

#Region "入力欄イベント"
        Private Function fnc項目番号(ByVal sender As Object) As Integer
            ' Tag holds the item index. An item whose mintIndex is 2 reports 101.
            Return 99 + gudt項目Data(CInt(CType(sender, Control).Tag)).mintIndex
        End Function

        Private Sub txt_Enter(sender As Object, e As EventArgs)
            RaiseEvent Frmプリント範囲_Got(fnc項目番号(sender))
        End Sub

        Private Sub txt_Leave(sender As Object, e As EventArgs)
            ' The check runs before Lost, so handlers already see the updated mblnERR_On and box
            ' colour.
            sub入力チェック(CType(sender, NnsTextBox.NnsTextBox))
            RaiseEvent Frmプリント範囲_Lost(fnc項目番号(sender))
        End Sub

        Private Sub txt_TextChanged(sender As Object, e As EventArgs)
            ' Runs on every change, so a box turns pink while a value is only partly typed and
            ' clears once the value is valid.
            sub入力チェック(CType(sender, NnsTextBox.NnsTextBox))
            RaiseEvent Frmプリント範囲_Txtchg(fnc項目番号(sender))
        End Sub

        Private Sub txt_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Return Then
                ' SuppressKeyPress stops Return from reaching the box. TxtIn is raised first, then
                ' focus moves to the next tab stop, wrapping to the first; that move fires Leave,
                ' with its check and Lost.
                e.SuppressKeyPress = True
                RaiseEvent Frmプリント範囲_TxtIn(fnc項目番号(sender))
                Me.SelectNextControl(CType(sender, Control), True, True, True, True)
            End If
        End Sub

        Private Sub btn_Enter(sender As Object, e As EventArgs)
            RaiseEvent Frmプリント範囲_Got(fnc項目番号(sender))
        End Sub

        Private Sub btn_Leave(sender As Object, e As EventArgs)
            RaiseEvent Frmプリント範囲_Lost(fnc項目番号(sender))
        End Sub

        ' 自由選択リストを開く（部門・仕入先のリストはこのプログラムでは作らない）
        Private Sub btn自由選択_Click(sender As Object, e As EventArgs)
            ' Only items 1, 8 and 19 open a dialog, and each list comes from the last Sub店舗自由選択,
            ' Subメーカー自由選択 or Sub季節自由選択 call. Any other Tag does nothing.
            Select Case CInt(CType(sender, Control).Tag)
                Case 1
                    gFrm店舗選択.ShowDialog(Me)
                Case 8
                    gFrmメーカー選択.ShowDialog(Me)
                Case 19
                    gFrm季節選択.ShowDialog(Me)
            End Select
        End Sub

        Private Sub chk_CheckedChanged(sender As Object, e As EventArgs)
            ' The box's Tag is its number 1 to 8, and the parent GroupBox's Tag is the group 1 to
            ' 3.
            Dim intN As Integer = CInt(CType(sender, Control).Tag)
            Select Case CInt(CType(sender, Control).Parent.Tag)
                Case 1
                    RaiseEvent Frmプリント範囲_Chk1Chg(intN)
                Case 2
                    RaiseEvent Frmプリント範囲_Chk2chg(intN)
                Case 3
                    RaiseEvent Frmプリント範囲_Chk3chg(intN)
            End Select
        End Sub

        ' 選択された側のボタンだけ通知する
        Private Sub rbn_CheckedChanged(sender As Object, e As EventArgs)
            Dim intN As Integer = CInt(CType(sender, Control).Tag)
            ' Moving the selection from button 2 to button 5 fires CheckedChanged for both. Button
            ' 2 is now unchecked and exits here, so only 5 is reported.
            If Not CType(sender, RadioButton).Checked Then Exit Sub
            Select Case CInt(CType(sender, Control).Parent.Tag)
                Case 1
                    RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                Case 2
                    RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                Case 3
                    RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
            End Select
        End Sub
#End Region

#Region "入力チェック"
        '********************************************************************************
        '*  機能：欄の値をチェックし、エラー表示（欄の色・フッターのメッセージ）と mblnERR_On を更新
        '********************************************************************************
        Private Sub sub入力チェック(ByVal txt As NnsTextBox.NnsTextBox)
            Dim intI As Integer = CInt(txt.Tag)

            ' On success the footer message is cleared even if another box is still wrong;
            ' mblnERR_On still reflects all boxes.
            If fnc入力チェック(intI, txt.Text) Then
                mlstERR.Remove(txt)
                txt.BackColor = SystemColors.Window
                CntFP.mcntFPstrMsg = ""
            Else
                ' Contains keeps each box listed once, so a single Remove clears it once it
                ' passes.
                If Not mlstERR.Contains(txt) Then mlstERR.Add(txt)
                txt.BackColor = Color.LightPink
                ' The footer shows the item's mstrMemo1 as the error text.
                CntFP.mcntFPstrMsg = gudt項目Data(intI).mstrMemo1.Trim()
            End If
            mblnERR_On = (mlstERR.Count > 0)
            CntFP.cntsubFP_Disp(5)
        End Sub

        ''' <summary>数字のみで mlngInitFrom～mlngInitTo の範囲内か（年月は yyyy/MM の正しい年月）。品番・カラー名称・サイズ名称は見ない</summary>
        Private Function fnc入力チェック(ByVal intI As Integer, ByVal strText As String) As Boolean
            Dim dtm As Date
            Dim lng As Long

            Select Case intI
                ' These text items are accepted as typed.
                Case 16, 25, 26
                    Return True
                Case 2
                    ' The text must match yyyy/MM exactly, with a two-digit month that is a real
                    ' month. The slash is then removed and the six-digit yyyyMM number is compared
                    ' with the range, so the bounds must use that form too.
                    If Not Date.TryParseExact(strText, "yyyy/MM", CultureInfo.InvariantCulture, DateTimeStyles.None, dtm) Then Return False
                    strText = Replace(strText, "/", "")
            End Select

            ' NumberStyles.None allows digits only, so empty text, spaces, a sign or separators
            ' fail, as does a value beyond Long; "007" passes as 7.
            If Not Long.TryParse(strText, NumberStyles.None, CultureInfo.InvariantCulture, lng) Then Return False
            With gudt項目Data(intI)
                ' Both bounds are inclusive: with a range of 1 to 999, "999" passes and "1000"
                ' fails.
                Return lng >= .mlngInitFrom And lng <= .mlngInitTo
            End With
        End Function
#End Region

#Region "ファンクションキー処理"
        Private Sub Frmプリント範囲_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            Dim intKey As Integer

            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                ' Keys.F1 to Keys.F12 are consecutive, so F1 gives 1 and F12 gives 12. With Shift,
                ' Shift+F1 gives 13, the key that asks for a staff number.
                intKey = e.KeyCode - Keys.F1 + 1
                If e.Shift Then intKey = intKey + 12
                ' Marking the key handled keeps it from the focused control.
                e.Handled = True
                subFkey_Out(intKey)
            End If
        End Sub

        ''' <summary>有効なキー（Fkey）の時だけ Frmプリント範囲_Out を発生させる。13（担当者）は先に担当者番号を入力させる</summary>
        Private Sub subFkey_Out(ByVal intKey As Integer)
            ' Fkey has entries 0 to 24, so every number produced from the keys fits.
            If Not Fkey(intKey) Then Exit Sub
            ' The staff number prompt runs first, and Out for 13 is raised whether the prompt
            ' ended with OK or cancel.
            If intKey = 13 Then sub担当者入力()
            RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        '********************************************************************************
        '*  機能：担当者番号の入力（数字のみ。取消・数字以外は変更なし）
        '********************************************************************************
        Private Sub sub担当者入力()
            Dim lng As Long
            ' A new dialog is built on each call and disposed at the end, because a form shown
            ' with ShowDialog is not disposed when it closes.
            Dim frm As New Form With {.Name = "Frm担当者入力", .Text = "担当者", .ClientSize = New Size(240, 90),
                                      .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                      .ControlBox = False, .ShowInTaskbar = False}
            Dim txt As New TextBox With {.Name = "txt担当者", .Location = New Point(110, 16), .Size = New Size(80, 19),
                                         .MaxLength = 5, .Text = CStr(glngIni担当者)}
            Dim btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Location = New Point(36, 52), .Size = New Size(80, 26),
                                          .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "取消", .Location = New Point(124, 52), .Size = New Size(80, 26),
                                              .DialogResult = DialogResult.Cancel}

            frm.Controls.Add(New Label With {.Text = "担当者番号:", .AutoSize = True, .Location = New Point(20, 19)})
            frm.Controls.Add(txt)
            frm.Controls.Add(btnOK)
            frm.Controls.Add(btnCancel)
            frm.AcceptButton = btnOK
            frm.CancelButton = btnCancel

            ' AndAlso parses only after OK. A cancel, empty text or anything other than digits
            ' leaves the number unchanged.
            If frm.ShowDialog(Me) = DialogResult.OK AndAlso
               Long.TryParse(txt.Text, NumberStyles.None, CultureInfo.InvariantCulture, lng) Then
                glngIni担当者 = lng
                ' Header slot 8 shows the number zero-padded to five digits, so 42 becomes
                ' "00042".
                CntHP.mcntHP_NAME(8) = Format(lng, "00000")
                CntHP.mcntHP_Disp()
            End If
            frm.Dispose()
        End Sub
#End Region

    End Class

End Namespace
