Partial Public Class FrmH7633DK_設定

    ''' <summary>
    ''' Snapshot of which function keys are enabled once setup finishes, indexed by key number 1 to
    ''' 24, so it can be read later without asking the footer control again.
    ''' </summary>
    Private Fkey(24) As Boolean

    ''' <summary>
    ''' These numbers match the value KeyDown computes from the pressed key and the number the
    ''' cntFkey_Down handler receives, so a pressed key's number selects its Case directly.
    ''' </summary>
    Private Const F終了 = 1
    Private Const F中止 = 3
    Private Const F実行 = 12

    '======================================================================================
    '初期処理
    '======================================================================================
    Private Sub FrmH7633DK_設定_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        'ヘッダー情報を取得
        Call CntHP.mcntHP_Init()

        'フッター情報を取得
        Call CntFP.mcntFP_Init()

        ' The title must be set after mcntHP_Init and before mcntHP_Disp so that the header is
        ' drawn with this name.
        CntHP.mcntHP_NAME(0) = "発注入庫残集計"

        Call CntHP.mcntHP_Disp()

        'ファンクション情報(可変)の設定
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(F終了) = True

        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = System.Drawing.Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = System.Drawing.Color.Black

        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = System.Drawing.Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = System.Drawing.Color.Red

        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = System.Drawing.Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = System.Drawing.Color.DarkGreen

        Dim ii As Integer
        ' This copies the enabled state of keys 1..24 after setup. Index 0 is not copied.
        For ii = 1 To 24
            Fkey(ii) = CntFP.mcntFPintF_FUNC(ii)
        Next

        ' The footer is drawn only after every key's label, colours and enabled flag are set, so
        ' it shows the final settings.
        Call CntFP.cntsubFP_Disp(1)

        ' The password check runs at the end of Shown, after the header and footer are drawn, so
        ' the dialog opens over a form that is already visible.
        Call sub処理開始()

    End Sub
    '======================================================================================
    '   個別キー処理
    '======================================================================================
    Private Sub FrmH7633DK_設定_KeyDown(ByVal sender As System.Object,
                                    ByVal e As System.Windows.Forms.KeyEventArgs) _
                                            Handles MyBase.KeyDown

        'FunctionkeyのみKeydoenイベントを操作する
        If (e.KeyCode >= System.Windows.Forms.Keys.F1) And (e.KeyCode <= System.Windows.Forms.Keys.F12) Then
            ' This maps F1..F12 to 1..12. Example: F12 is 123 - 112 + 1 = 12. KeyPreview lets the
            ' form see these keys before its child controls.
            Call CntFP.cntFkey_Down_Chk(CInt(e.KeyCode) - System.Windows.Forms.Keys.F1 + 1)
        End If

    End Sub
    '======================================================================================
    '   ファンクションキー押下時処理
    '======================================================================================
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) _
                                    Handles CntFP.cntFkey_Down

        ' The handler receives the key number from the footer control; a number that matches none
        ' of the three constants selects no Case, so nothing happens.
        Select Case e

            '終了
            Case F終了
                ' F1 closes the form.
                Call Me.Close()

            '中止
            Case F中止


            Case F実行

        End Select

    End Sub


    ''' <summary>
    ''' Shows the modal password dialog and closes this form when the entered value differs from
    ''' gintIniSuperPassWord.
    ''' </summary>
    Private Sub sub処理開始()

        'パスワード入力
        gobjPassWord.ShowDialog()

        'パスワードが違っていれば終了
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Call Me.Close()
        End If

    End Sub

End Class
