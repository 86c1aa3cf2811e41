' Starts a hidden launcher form that prepares the shared database objects and settings and then
' hands all user interaction to the print-range dialog gFrmプリント範囲. Load starts common processing
' and opens or reuses the connection mcnnMate, then gives it and gobjCommDB to every helper object
' and sub-form. Load also copies the initial settings into globals and reads the screen-definition
' XML. Shown wires the dialog's events, fills its header and footer panels, applies the
' command-line default and shows the dialog modally. When the dialog returns, the form closes, and
' FormClosed writes settings back, ends common processing and releases the shared objects.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports cls共通処理                      '共通処理クラス
Imports clsDBNRI
Imports clsCommDB

Imports System.Xml.Serialization             'XML Selializeの宣言
Imports System.IO
Imports System.Text                          'Encodeの宣言

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class mFrmH7633DK
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer added no components, so the check keeps
        ' Dispose from failing on a bare form.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'mFrmH7633DK
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmH7633DK"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

#Region "コンストラクタ処理"
    ''' <summary>
    ''' Only builds the designer layout; all setup work happens later, in Load and Shown.
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' True only when Load opened the connection itself; FormClosed closes the connection only in
    ''' that case, so a connection that was already open is left open.
    ''' </summary>
    Private mblnDBOpen As Boolean       'DBオープンフラグ
#End Region

#Region "XML定義項目変数"
    ''' <summary>
    ''' Relative path that is appended to either the system directory or the application folder when
    ''' the definition is read.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\H7633DK_発注入庫残集計.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Encoding used to decode the screen-definition XML file.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Replaced by the deserialized definition on a successful read; its Xmlプリンター value is later
    ''' shown in the dialog header.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    'XMLシリアル化対象のオブジェクトを指定して、XmlSerializerオブジェクトを作成する。
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))
#End Region

#Region "レコードカウンタ"
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0
#End Region

#Region "変数"
    'getで使用
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer

    Private mstrCommand As String
    'Back時 1つ前に戻るコントロール
    Private mintBakGot_e As Integer
    Private mblnTenpoFree_Get As Boolean = False    '店舗フリー検索チェック用
    Private mblnMakerFree_Get As Boolean = False    'メーカーフリー検索チェック用
    Private mblnKisetuFree_Get As Boolean = False    '季節フリー検索チェック用
#End Region

#Region "終了処理"
    Private Sub mFrmH7633DK_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The staff number is written back as five digits, for example 42 becomes "00042". These
        ' values are set before psb共通終了 is called, so that call sees the current staff member,
        ' level and last CSV write path.
        gobjCommDB.Xml初期設定.Xml担当者 = VB.Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = VB.Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        Call gobjCommDB.psb共通終了()
        ' A connection that was open before Load ran is left open for whoever opened it.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        '-DB Objの解放---
        gobjCommDB = Nothing
        ' All shared helper objects and sub-forms are cleared here, so nothing may use them after
        ' this form closes.
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing

        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmモニター明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
#End Region

#Region "メイン処理"
    Private Sub mFrmH7633DK_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the process at once, so FormClosed and its cleanup do not run on this path.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' If the shared connection is still closed, gobjCommDB opens it and this form takes
        ' ownership. Otherwise the existing connection is handed to gobjCommDB and is not closed
        ' on exit.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '---DBの未設定部分を解消---
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Each helper object and sub-form listed here gets the same connection object, so these
        ' assignments must come before any of them runs a query.
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmモニター明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate


        ' The helpers and the print-range dialog share this single gobjCommDB instance, including
        ' its settings and message lookups.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '--- システム日付 最後に取得 ---
        gobjCommDB.pfcGetSysdate()

        ' Start date and time are taken only after pfcGetSysdate has refreshed mintSYSDATE and
        ' mintSYSDATE_Time.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '-----------------------------------
        'DBinit.iniの設定処理(共通)
        '-----------------------------------
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' CInt and CLng raise an exception for a blank or non-numeric setting, and nothing in Load
        ' catches it.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        ' CBool accepts "True"/"False" or a numeric string, where any nonzero number gives True.
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)


        '-----------------------------------
        'DBinit.iniの設定処理
        '-----------------------------------
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)

        'コマンドラインを取得 
        mstrCommand = VB.Command
        'XML画面設定読み込み
        Call subXml_画面定義_Read()
        ' An unreadable definition closed the form, which released the DB objects used below.
        If Me.IsDisposed Then End

        'システム情報の取得
        Call gobjSystm.subシステム_Clear_All()
        ' Entry 0 is cleared and given the company number before fncシステム_get runs, and the
        ' period-start month and closing day are then read back from that same entry.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        Call gobjSystm.fncシステム_get()

        '当年度の期首月を設定
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME                '期首月
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME                  '締日

        ' The table setups run after the XML definition and system values are loaded.
        subMainDataTable_Set()                                      'メインテーブル設定メソッド(逆戻りクリア時一緒にコール)
        subPrintDataTable_Set()                                     'プリント範囲テーブル
        subworkMDataTable_Set()

        mintBakGot_e = 105
    End Sub

    Private Sub FrmH7633DK_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        With gFrmプリント範囲
            ' Shown is raised once for a form, so each handler is added only once.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf Me.gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf Me.gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf Me.gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf Me.gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf Me.gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf Me.gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf Me.gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf Me.gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf Me.gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf Me.gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf Me.gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf Me.gFrmプリント範囲_Chk2Chg
            AddHandler .Frmプリント範囲_Chk3chg, AddressOf Me.gFrmプリント範囲_Chk3Chg

            Dim ii As Integer

            ' The dialog receives the same relative definition path, not the resolved full path.
            .mstr画面定義_File = mstr画面定義_File

            ' Array assignment shares the same instance, so changes the dialog makes to these
            ' arrays are visible here too.
            .gudtCommandData = gudtCommandData

            ' The dialog receives these arrays after subXml_to_項目Data has filled them during Load.
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            .gudt項目Data = gudt項目Data

            'ヘッダー名称展開
            gHeaderTitle = VB.RTrim(gudt項目Data(0).mstrMemo1)

            'Function_HeadPannel
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = VB.Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = VB.Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = VB.Format(glngIni担当者, "####0")

            ' Slot 11 is set only when the definition names a printer, so a blank value leaves the
            ' panel default in place.
            If VB.Len(VB.Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            Call .CntHP.mcntHP_Disp()

            'Function_FootPannel
            Call .CntFP.mcntFP_Init()

            ' Slots 0 and 1 are enabled, and F1 is the exit key.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True

            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            ' F3 (cancel) is drawn disabled at first.
            .CntFP.mcntFPintF_FUNC(3) = False

            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示
            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ


            ' Slots 13 and 17 repeat the labels F1 and F5 (slot n+12 carries key n's label) and
            ' are drawn disabled.
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black


            ' Copies the 24 panel flags into the dialog's Fkey array before the footer is drawn.
            For ii = 1 To 24
                .Fkey(ii) = .CntFP.mcntFPintF_FUNC(ii)
            Next ii

            Call .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' The staff number is redrawn in five-digit form, replacing the "####0" value set
            ' above; for example 42 shows as "00042" instead of "42".
            .CntHP.mcntHP_NAME(8) = VB.Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .PblnRbn2_Date_Syori = False

            ' After the footer is drawn, keys 1, 3, 5 to 8, 13 and 17 are set on in Fkey,
            ' including 3, 13 and 17 whose panel flags were False. subFkey_Function then applies
            ' this set.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True

            Call .subFkey_Function()

            ' The command-line default must be set before ShowDialog so the dialog opens with it.
            subCommand_処理()

            ' ShowDialog blocks until the dialog closes, and Me.Close then runs the FormClosed
            ' cleanup and ends this form.
            .ShowDialog()
            Me.Close()
        End With

    End Sub

    Private Sub subCommand_処理()


        With gFrmプリント範囲
            ' Only flag 1 uses the command line; for any other flag the radio choices are left as
            ' loaded.
            Select Case .gudtラジオボックス項目Data(2).mintFlag
                Case 1
                    ' Comparing a String with Nothing also matches "", so a missing or empty first
                    ' argument selects option 6.
                    If gudtCommandData(1).mstrConnand = Nothing Then
                        .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                    ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then   '数字か？
                        .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                    ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                        .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                    Else
                        ' The argument selects which of options 1 to 6 is checked. For example,
                        ' "3" sets mblnchkNm3_Chk, while "9" or "-2" falls to option 6. Only one
                        ' flag is set to True here, and the others are not reset.
                        Select Case CInt(gudtCommandData(1).mstrConnand)
                            Case 1
                                .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True
                            Case 2
                                .gudtラジオボックス項目Data(2).mblnchkNm2_Chk = True
                            Case 3
                                .gudtラジオボックス項目Data(2).mblnchkNm3_Chk = True
                            Case 4
                                .gudtラジオボックス項目Data(2).mblnchkNm4_Chk = True
                            Case 5
                                .gudtラジオボックス項目Data(2).mblnchkNm5_Chk = True
                            Case 6
                                .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                            Case Else
                                .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                        End Select
                    End If

            End Select
        End With

    End Sub
#End Region

#Region "XML設定ファイル読込処理"
    '********************************************************************************
    '*  機能：XML設定ファイル読込処理
    '*  戻値：なし
    '*
    '*  備考：
    '********************************************************************************
    Private Sub subXml_画面定義_Read()
        ' Declared outside the Try so the Catch block can close the reader.
        Dim sr As StreamReader
        '------------------------
        '　環境設定Fileの読込み
        '------------------------
        With gobjCommDB
            ' When gintSYS_TYPE is 1, the system directory copy is preferred and the application
            ' folder is the fallback; for any other type only the application folder is used.
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If Not File.Exists(mstrXml画面定義_File) Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With
        ' When the file is missing, defaults are set instead, and 項目Data is still filled either
        ' way.
        If File.Exists(mstrXml画面定義_File) = True Then
            'XMLファイルを開く
            sr = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Decodes the file as Shift_JIS and replaces the whole definition object.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                'ファイルを閉じる
                sr.Close()
                ' Runs only after a successful deserialize and close. An exception here also goes
                ' to the Catch below, which closes the already-closed reader again.
                Call subXml_to_項目Data()
            Catch e As Exception
                With gobjCommDB
                    ' Message 90/90 is shown only if FncGET_MSG finds it; the form closes either
                    ' way.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                ' Closing here disposes the form, and Load checks for this right after the call
                ' returns.
                Me.Close()
            End Try
        Else
            'XMLがない場合
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub
#End Region

End Class
