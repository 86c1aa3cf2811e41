Option Strict Off
Option Explicit On
Imports Npgsql

Namespace Global.cls共通処理

    ''' <summary>
    ''' Loads purchase-order detail rows into gdtbOutTableM over the Npgsql connection in gcnnMate,
    ''' filtered by conditions the caller sets before the form is shown. subPara_new clears every
    ''' condition and then the caller fills the range entries in gPara基本 and the code lists with
    ''' their Free flags. On Load, only table code 33 runs a query, and sub条件 adds one ANDed clause
    ''' with its own named parameters for each enabled condition. The form is invisible and closes
    ''' itself after loading when gblnFrmDisp is set.
    ''' </summary>
    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
    End Structure

    Public Structure udtPara取得M
        Public blnGetFlag As Boolean
    End Structure

    '======================================================================================
    '   モニター明細：条件に合う明細を gdtbOutTableM に取得する
    '   （gblnFrmDisp = True の時は表示せずに取得して閉じる）
    '======================================================================================
    Public Class Frmモニター明細
        Inherits System.Windows.Forms.Form

        Public gcnnMate As NpgsqlConnection
        Public gintBaraType As Integer
        Public gintTABLE As Integer                 '33 = 発注明細
        Public gblnGeT明細 As Boolean
        Public gblnGet合計 As Boolean
        Public gblnFrmDisp As Boolean
        Public gblnSort As Boolean
        Public gblnCancel As Boolean
        ''' <summary>
        ''' Index numbers are condition numbers (0 to 40); Load reads entries 26, 8 and 30.
        ''' </summary>
        Public gPara基本(40) As udtPara基本          '3 店舗 6 部門 7 仕入先 8 ブランド 26 納期 30 季節
        Public gPara取得M(40) As udtPara取得M
        ''' <summary>
        ''' Load replaces this with a new table, so a reference kept from an earlier load still
        ''' holds the old rows.
        ''' </summary>
        Public gdtbOutTableM As New DataTable

        ''' <summary>
        ''' A code list is used only when its Free flag is True; a Nothing or empty list leaves that
        ''' column unfiltered.
        ''' </summary>
        Public mudtTENPO_SET() As Integer, mintTENPO_Free_MAX As Integer, mblnTenpoFree As Boolean
        Public mudtBUMON_SET() As Integer, mintBUMON_Free_MAX As Integer, mblnBumonFree As Boolean
        Public mudtSIIRE_SET() As Integer, mintSIIRE_Free_MAX As Integer, mblnSiireFree As Boolean
        Public mudtMAKER_SET() As Integer, mintMAKER_Free_MAX As Integer, mblnMakerFree As Boolean
        Public mudtKISETU_SET() As Integer, mintKISETU_Free_MAX As Integer, mblnKisetuFree As Boolean

        Public Sub New()
            Me.ShowInTaskbar = False
            ' Opacity 0 keeps the window unseen even while it is shown.
            Me.Opacity = 0
        End Sub

        ''' <summary>全条件をクリア</summary>
        Public Sub subPara_new()
            ReDim gPara基本(40)
            ReDim gPara取得M(40)
            ' ReDim to -1 gives zero-length arrays, not Nothing, which sub条件 treats as no filter.
            ReDim mudtTENPO_SET(-1), mudtBUMON_SET(-1), mudtSIIRE_SET(-1), mudtMAKER_SET(-1), mudtKISETU_SET(-1)
            mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0
            mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
            mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False
            mblnMakerFree = False : mblnKisetuFree = False
            gintBaraType = 0 : gintTABLE = 0
            gblnGeT明細 = False : gblnGet合計 = False : gblnFrmDisp = False : gblnSort = False
        End Sub

        Private Sub Frmモニター明細_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            gblnCancel = False
            gdtbOutTableM = New DataTable
            If gintTABLE = 33 Then
                Using cmd As New NpgsqlCommand("", gcnnMate)
                    Dim strWhere As String = ""
                    ' The delivery-date condition always filters by its From–To range, because it
                    ' is passed with no free list.
                    sub条件(cmd, strWhere, 26, "NDATE", False, Nothing)
                    sub条件(cmd, strWhere, 8, "MAKER", mblnMakerFree, mudtMAKER_SET)
                    sub条件(cmd, strWhere, 30, "KISETU", mblnKisetuFree, mudtKISETU_SET)
                    cmd.CommandText = "SELECT TENPO, MAKER, KISETU, NDATE, KOSU, SIKOSU, UKIN FROM HACYU" & strWhere
                    Using da As New NpgsqlDataAdapter(cmd)
                        da.Fill(gdtbOutTableM)
                    End Using
                End Using
            End If
            If gblnFrmDisp Then Me.Close()
        End Sub

        ' 範囲（From～To）または自由選択のコード一覧（空なら絞らない）
        Private Sub sub条件(ByVal cmd As NpgsqlCommand, ByRef strWhere As String, ByVal intNo As Integer,
                          ByVal strCol As String, ByVal blnFree As Boolean, ByVal intCd() As Integer)
            If Not gPara基本(intNo).blnWhereFlag Then Exit Sub
            If blnFree Then
                ' An empty list adds no clause, so every code passes rather than none.
                If intCd Is Nothing OrElse intCd.Length = 0 Then Exit Sub
                ' The first clause starts with WHERE and later ones with AND, e.g. " WHERE MAKER =
                ' ANY(@P8)". Suffixing the condition number keeps the parameter names unique.
                strWhere &= If(strWhere = "", " WHERE ", " AND ") & strCol & " = ANY(@P" & intNo & ")"
                cmd.Parameters.AddWithValue("P" & intNo, intCd)
            Else
                ' BETWEEN includes both ends: with From 100 and To 200, both 100 and 200 match. If
                ' From is greater than To, nothing matches.
                strWhere &= If(strWhere = "", " WHERE ", " AND ") & strCol & " BETWEEN @F" & intNo & " AND @T" & intNo
                cmd.Parameters.AddWithValue("F" & intNo, gPara基本(intNo).lngFrom)
                cmd.Parameters.AddWithValue("T" & intNo, gPara基本(intNo).lngTo)
            End If
        End Sub

    End Class

    ''' <summary>集計明細（接続のみ）</summary>
    Public Class Frm集計明細
        Inherits System.Windows.Forms.Form
        Public gcnnMate As NpgsqlConnection
    End Class

    ''' <summary>マスタ取得（接続のみ）</summary>
    Public Class FrmMs_Get
        Inherits System.Windows.Forms.Form
        Public mcnnMate As NpgsqlConnection
    End Class

End Namespace
