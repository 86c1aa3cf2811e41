Option Strict Off
Option Explicit On

Namespace Global.cls共通処理

    ''' <summary>パスワード入力（数字）。入力値は mintPassWord</summary>
    Public Class FrmPassWord
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Holds the number typed before OK. Shown resets it to 0, so after ShowDialog a value of 0
        ''' covers three cases: an entry of 0, empty text, or text that is not an Integer.
        ''' </summary>
        Public mintPassWord As Integer
        Friend WithEvents txtPassWord As New TextBox With {.Location = New Point(110, 20), .Size = New Size(120, 19), .UseSystemPasswordChar = True}
        Friend WithEvents btnOK As New Button With {.Location = New Point(90, 56), .Size = New Size(80, 26), .Text = "OK"}

        Public Sub New()
            Me.Text = "パスワード"
            Me.ClientSize = New Size(260, 94)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ControlBox = False
            Me.Controls.Add(New Label With {.Location = New Point(12, 23), .AutoSize = True, .Text = "パスワード:"})
            Me.Controls.Add(txtPassWord)
            Me.Controls.Add(btnOK)
            Me.AcceptButton = btnOK
        End Sub

        ''' <summary>
        ''' Clearing on every Shown lets one instance be shown again without keeping the previous
        ''' entry.
        ''' </summary>
        Private Sub FrmPassWord_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            txtPassWord.Text = ""
            mintPassWord = 0
            txtPassWord.Focus()
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' Integer.TryParse accepts surrounding spaces and a sign, so " -7" gives -7, while
            ' "12a" or a value past Integer range leaves 0.
            If Not Integer.TryParse(txtPassWord.Text, mintPassWord) Then mintPassWord = 0
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
