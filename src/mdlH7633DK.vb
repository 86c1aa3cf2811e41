Option Strict Off
Option Explicit On
Imports cls共通処理
Imports clsDBNRI
Imports clsCommDB
Imports Npgsql

'======================================================================================
'   H7633DK 発注入庫残集計　共通モジュール（グローバル変数・関数）
'======================================================================================
Module mdlH7633DK

#Region "共通オブジェクト"
    ''' <summary>
    ''' Shared database object whose mcnnMate connection is the one fnc名称取得 queries, so it must be
    ''' open before any name lookup below runs; Npgsql refuses commands on a closed connection.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.clsCommDB
    ''' <summary>
    ''' These are separate instances of the same class, and nothing here links them, so state held
    ''' in one is not seen by the others.
    ''' </summary>
    Public gobjTenpo As New clsDBNRI.clsDBNRI
    Public gobjDbnri As New clsDBNRI.clsDBNRI
    Public gobjBunri As New clsDBNRI.clsDBNRI
    Public gobjBumon As New clsDBNRI.clsDBNRI
    Public gobjTanto As New clsDBNRI.clsDBNRI
    Public gobjSiire As New clsDBNRI.clsDBNRI
    Public gobjMaker As New clsDBNRI.clsDBNRI
    Public gobjSyohn As New clsDBNRI.clsDBNRI
    Public gobjKmf As New clsDBNRI.clsDBNRI
    Public gobjClass As New clsDBNRI.clsDBNRI
    Public gobjRegmf As New clsDBNRI.clsDBNRI
    Public gobjSystm As New clsDBNRI.clsDBNRI

    ''' <summary>
    ''' Each form is created once, when the module is first used, so every caller that goes through
    ''' these fields reaches the same instance.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmモニター明細 As New Frmモニター明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public gobjPassWord As New FrmPassWord
    Public gobj日付管理 As New cls日付管理

    ''' <summary>
    ''' This connection is separate from gobjCommDB.mcnnMate, and the name lookups in this module
    ''' use the latter.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection
#End Region

#Region "データテーブル"
    Public gdtbMain As New DataTable
    Public gdtbWork As New DataTable
    Public gdtbWorkM As New DataTable
    Public gdtbPrint As New DataTable
#End Region

#Region "画面定義・コマンド・日付区分"
    ''' <summary>
    ''' VB array bounds are upper indexes, so this gives 29 entries (0 to 28), and the arrays below
    ''' hold 4, 4, 5 and 6.
    ''' </summary>
    Public gudt項目Data(28) As udt項目Data
    Public gudtチェックボックス項目Data(3) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData

    Public Structure udtDateData
        Public intYYYYMM As Integer
        Public intDateS As Integer
        Public intDateE As Integer
    End Structure
    ''' <summary>
    ''' Ten entries, indexes 0 to 9, each a month with a start and an end value.
    ''' </summary>
    Public gDateData(9) As udtDateData
#End Region

#Region "プログラム情報"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gstrPGMID As String = "H7633DK"
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
#End Region

#Region "DBinit 設定値"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "集計条件"
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintDateS As Integer
    Public gintDateE As Integer
    Public gintLank As Integer
    Public gintPrintType As Integer

    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    ''' <summary>
    ''' In VB.NET the As Boolean applies to every name in the list, so all 24 flags are Boolean and
    ''' start as False.
    ''' </summary>
    Public gblnChk1_Flag1, gblnChk1_Flag2, gblnChk1_Flag3, gblnChk1_Flag4 As Boolean
    Public gblnChk1_Flag5, gblnChk1_Flag6, gblnChk1_Flag7, gblnChk1_Flag8 As Boolean
    Public gblnChk2_Flag1, gblnChk2_Flag2, gblnChk2_Flag3, gblnChk2_Flag4 As Boolean
    Public gblnChk2_Flag5, gblnChk2_Flag6, gblnChk2_Flag7, gblnChk2_Flag8 As Boolean
    Public gblnChk3_Flag1, gblnChk3_Flag2, gblnChk3_Flag3, gblnChk3_Flag4 As Boolean
    Public gblnChk3_Flag5, gblnChk3_Flag6, gblnChk3_Flag7, gblnChk3_Flag8 As Boolean

    Public gblnItemTenpo As Boolean         '店舗計対象
    Public gblnSiteiTenpo As Boolean        '指定店計対象
    Public gblnAllTenpo As Boolean          '全店計対象
#End Region

#Region "ファンクションキー色"
    ''' <summary>
    ''' Colour pairs for the display, immediate print, PDF and CSV keys; every second colour of a
    ''' pair is black.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "名称取得"
    '********************************************************************************
    '*  機能：店舗コードから店舗名称を取得（マスタに無い場合は空白）
    '********************************************************************************
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        ' Npgsql matches @CD here with the parameter that fnc名称取得 adds as "CD".
        Return fnc名称取得("SELECT TNAME FROM TENPO WHERE TENPO = @CD", intCd)
    End Function

    '********************************************************************************
    '*  機能：ブランドコードから名称を取得
    '*        999999998 = 順位指定以下の計、999999999 = 店舗計
    '********************************************************************************
    Public Function gFncメーカー名称取得(ByVal intCd As Integer) As String
        ' The two reserved codes are answered without querying MAKER; for example 999999998 gives
        ' その他計, the name on the rows that sum the brands below the chosen rank.
        Select Case intCd
            Case 999999998
                Return "その他計"
            Case 999999999
                Return "ブランド合計"
        End Select
        Return fnc名称取得("SELECT MNAME FROM MAKER WHERE MAKER = @CD", intCd)
    End Function

    Private Function fnc名称取得(ByVal strSQL As String, ByVal intCd As Integer) As String
        Using cmd As New NpgsqlCommand(strSQL, gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("CD", intCd)
            Dim obj As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing when no row matches and DBNull when the column is NULL,
            ' and both become an empty string.
            If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
            ' RTrim drops only trailing spaces, so a padded "本店   " comes back as "本店" while any
            ' leading spaces stay.
            Return RTrim(CStr(obj))
        End Using
    End Function
#End Region

End Module
