Option Strict Off
Option Explicit On
Imports Npgsql

Namespace Global.cls共通処理

    ''' <summary>
    ''' One entry per master code; blnTSEL says whether that code is checked, and Frm店舗選択 reads and
    ''' writes it through pbln選択.
    ''' </summary>
    Public Structure udtTENPO_SET
        Public intCd As Integer
        Public blnTSEL As Boolean
    End Structure

    ''' <summary>
    ''' Shared by the maker, season and supplier dialogs, with blnSEL as the checked flag.
    ''' </summary>
    Public Structure udtSEL_SET
        Public intCd As Integer
        Public blnSEL As Boolean
    End Structure

    Public Structure udtBUMON_SET
        Public intCd As Integer
        Public blnBSEL As Boolean
    End Structure

    '======================================================================================
    '   自由選択リスト（共通部分）
    '   「コード 名称」の行をチェック付きで表示し、チェックの変更はその場で派生側の配列へ書く。
    '   表示のたびに配列から作り直すので、閉じて開き直してもチェックは残る。
    '======================================================================================
    Public MustInherit Class Frm自由選択
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' CheckOnClick makes a single click toggle a row. That raises ItemCheck, which writes
        ''' straight to the derived class's array.
        ''' </summary>
        Friend WithEvents lst選択 As New CheckedListBox With {.Name = "lst選択", .Location = New Point(8, 8), .Size = New Size(304, 324),
                                                              .CheckOnClick = True, .IntegralHeight = False}
        Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Location = New Point(120, 340), .Size = New Size(80, 28), .Text = "OK"}

        ''' <summary>表示行（"コード 名称"）。配列と同じ並び</summary>
        Friend mstr表示() As String = {}

        ''' <summary>i 番目（0 から）の選択状態</summary>
        Protected MustOverride Property pbln選択(ByVal i As Integer) As Boolean

        Public Sub New()
            Me.ClientSize = New Size(320, 376)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.Controls.Add(lst選択)
            Me.Controls.Add(btnOK)
            Me.AcceptButton = btnOK
            ' Escape closes the same way as OK. Each change is already written to the array, so
            ' closing never undoes a check.
            Me.CancelButton = btnOK
        End Sub

        '********************************************************************************
        '*  機能：マスタ（コード, 名称 の２列）をコード順に読み、表示行を作る
        '*  戻値：コードの配列（派生側の配列作成に使う）
        '********************************************************************************
        Friend Function fnc一覧読込(ByVal cnnMate As NpgsqlConnection, ByVal strSQL As String) As Integer()
            Dim lstCd As New List(Of Integer)
            Dim lstNm As New List(Of String)

            Using cmd As New NpgsqlCommand(strSQL, cnnMate)
                Using rdr = cmd.ExecuteReader()
                    Do While rdr.Read()
                        lstCd.Add(rdr.GetInt32(0))
                        lstNm.Add(rdr.GetInt32(0).ToString() & " " & RTrim(rdr.GetString(1)))
                    Loop
                End Using
            End Using

            ' Display rows are replaced here, but the array is left to the caller. The caller must
            ' rebuild it from the returned codes so that row i and entry i refer to the same code.
            mstr表示 = lstNm.ToArray()
            Return lstCd.ToArray()
        End Function

        Private Sub Frm自由選択_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            Dim ii As Integer
            ' The list is rebuilt from mstr表示 and the current flags on every Shown, so checks
            ' survive closing and reopening. pbln選択 must have an entry for every display row.
            lst選択.Items.Clear()
            For ii = 0 To mstr表示.Length - 1
                lst選択.Items.Add(mstr表示(ii), pbln選択(ii))
            Next
            lst選択.Focus()
        End Sub

        Private Sub lst選択_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lst選択.ItemCheck
            ' ItemCheck fires before the change is applied, so NewValue, not the list's current
            ' state, gives the state being set.
            pbln選択(e.Index) = (e.NewValue = CheckState.Checked)
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Me.Close()
        End Sub

    End Class

    '======================================================================================
    '   自由選択リスト（店舗・ブランド・季節・部門・仕入先）
    '======================================================================================
    Public Class Frm店舗選択
        Inherits Frm自由選択
        ''' <summary>
        ''' Set by the caller to the array length; this class never reads it.
        ''' </summary>
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET

        Public Sub New()
            Me.Text = "店舗選択"
        End Sub

        Protected Overrides Property pbln選択(ByVal i As Integer) As Boolean
            Get
                Return mudtTENPO_SET(i).blnTSEL
            End Get
            Set(value As Boolean)
                mudtTENPO_SET(i).blnTSEL = value
            End Set
        End Property
    End Class

    Public Class Frmメーカー選択
        Inherits Frm自由選択
        Public mintmaker_Max As Integer
        ''' <summary>
        ''' Indexed like the display rows and filled by the caller after fnc一覧読込.
        ''' </summary>
        Public mudtmaker_SET() As udtSEL_SET

        Public Sub New()
            Me.Text = "ブランド選択"
        End Sub

        Protected Overrides Property pbln選択(ByVal i As Integer) As Boolean
            Get
                Return mudtmaker_SET(i).blnSEL
            End Get
            Set(value As Boolean)
                mudtmaker_SET(i).blnSEL = value
            End Set
        End Property
    End Class

    Public Class Frm季節選択
        Inherits Frm自由選択
        Public mintKisetu_Max As Integer
        ''' <summary>
        ''' Indexed like the display rows and filled by the caller after fnc一覧読込.
        ''' </summary>
        Public mudtKISETU_SET() As udtSEL_SET

        Public Sub New()
            Me.Text = "季節選択"
        End Sub

        Protected Overrides Property pbln選択(ByVal i As Integer) As Boolean
            Get
                Return mudtKISETU_SET(i).blnSEL
            End Get
            Set(value As Boolean)
                mudtKISETU_SET(i).blnSEL = value
            End Set
        End Property
    End Class

    Public Class Frm部門選択
        Inherits Frm自由選択
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As udtBUMON_SET

        Protected Overrides Property pbln選択(ByVal i As Integer) As Boolean
            Get
                Return mudtBUMON_SET(i).blnBSEL
            End Get
            Set(value As Boolean)
                mudtBUMON_SET(i).blnBSEL = value
            End Set
        End Property
    End Class

    Public Class Frm仕入選択
        Inherits Frm自由選択
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As udtSEL_SET

        Protected Overrides Property pbln選択(ByVal i As Integer) As Boolean
            Get
                Return mudtSiire_SET(i).blnSEL
            End Get
            Set(value As Boolean)
                mudtSiire_SET(i).blnSEL = value
            End Set
        End Property
    End Class

End Namespace
