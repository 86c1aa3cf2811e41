Option Strict Off
Option Explicit On

'======================================================================================
'   共通コントロール：ヘッダーパネル・ファンクションキーパネル・入力テキストボックス
'======================================================================================
Namespace Global.cntHaedPanel86

    ''' <summary>画面上部の見出し（0 タイトル 1 プログラムID 2 版 3～8 店舗・端末・担当者 11 プリンター）</summary>
    Public Class cntHeadPanel86
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' These are the texts for the twelve labels, indexed as in the class summary. Setting them
        ''' changes nothing on screen until mcntHP_Disp copies them onto the labels.
        ''' </summary>
        Public mcntHP_NAME(11) As String
        Friend mlblHP(11) As Label

        Public Sub New()
            ' This gives the X position for each label index. Indexes 0 to 2 go on the top row at
            ' Y 12, and the rest go at Y 52.
            Dim intX() As Integer = {10, 600, 700, 10, 80, 160, 230, 310, 370, 0, 0, 450}
            Dim ii As Integer
            Me.Size = New Size(800, 80)
            Me.BackColor = Color.Navy
            For ii = 0 To 11
                mlblHP(ii) = New Label With {.AutoSize = True, .ForeColor = Color.White,
                                             .Location = New Point(intX(ii), If(ii = 0 Or ii = 1 Or ii = 2, 12, 52))}
                If ii = 0 Then mlblHP(ii).Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)
                Me.Controls.Add(mlblHP(ii))
            Next
        End Sub

        ''' <summary>
        ''' This blanks only the texts. The labels keep showing the old text until mcntHP_Disp runs.
        ''' </summary>
        Public Sub mcntHP_Init()
            Dim ii As Integer
            For ii = 0 To 11
                mcntHP_NAME(ii) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            Dim ii As Integer
            For ii = 0 To 11
                mlblHP(ii).Text = mcntHP_NAME(ii)
            Next
        End Sub

    End Class

End Namespace

Namespace Global.cntFkeyPanel86

    ''' <summary>画面下部のファンクションキー（1～12 = F1～F12、13～24 = Shift+F1～F12）・メッセージ・進捗</summary>
    Public Class cntFkeyPanel86
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' This is raised only from cntFkey_Down_Chk, with the key number 1 to 24.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        ''' <summary>
        ''' These per-key settings are indexed by key number, and the buttons read indexes 1 to 24.
        ''' A False flag both disables the button and blocks the event.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>
        ''' (0) is the maximum and (1) is the current value. Init sets them to 100 and 0.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer

        Friend mbtnFP(24) As Button
        Friend mlblMsg As New Label With {.Location = New Point(4, 2), .Size = New Size(590, 18)}
        Friend mpbrFP As New ProgressBar With {.Location = New Point(600, 2), .Size = New Size(190, 16)}

        Public Sub New()
            Dim ii As Integer
            Me.Size = New Size(796, 99)
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrFP)
            For ii = 1 To 24
                ' There are twelve buttons per row, 66 pixels apart, so key 14 lands at X 70, Y 59
                ' on the second row. Tag keeps the key number for the click handler.
                mbtnFP(ii) = New Button With {.Tag = ii, .Size = New Size(64, 38), .TabStop = False, .Font = New Font(Me.Font.FontFamily, 7.5!),
                                              .Location = New Point(4 + ((ii - 1) Mod 12) * 66, 20 + ((ii - 1) \ 12) * 39)}
                AddHandler mbtnFP(ii).Click, AddressOf btnFP_Click
                Me.Controls.Add(mbtnFP(ii))
            Next
            ' Init only fills the arrays, so buttons show no text until cntsubFP_Disp(1) runs.
            ' Clicks are already ignored, because every flag is False.
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            Dim ii As Integer
            For ii = 0 To 24
                mcntFPintF_FUNC(ii) = False
                mcntFPstrL_NAME(ii) = ""
                mcntFPstrB_NAME(ii) = ""
                mcntFPcolBColor(ii) = SystemColors.Control
                mcntFPcolFColor(ii) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 100
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>1 = キー再表示、5 = メッセージ表示、6 = 進捗表示（(0) 最大値、(1) 現在値）</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim ii As Integer
            Select Case intMode
                Case 1
                    For ii = 1 To 24
                        With mbtnFP(ii)
                            ' The caption has two lines: the trimmed first name on top and the
                            ' second name below it.
                            .Text = Trim(mcntFPstrL_NAME(ii)) & vbCrLf & mcntFPstrB_NAME(ii)
                            .Enabled = mcntFPintF_FUNC(ii)
                            .BackColor = mcntFPcolBColor(ii)
                            .ForeColor = mcntFPcolFColor(ii)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' Maximum is kept at 1 or more, and the value is clamped into 0 to Maximum, so
                    ' the ProgressBar never gets an out-of-range value. For example, a maximum of
                    ' 0 with a current value of 5 shows 1 of 1.
                    mpbrFP.Maximum = Math.Max(1, mcntFPintPbar(0))
                    mpbrFP.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), mpbrFP.Maximum)
            End Select
        End Sub

        ''' <summary>有効なキーの時だけ cntFkey_Down を発生させる</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Keys outside 1 to 24, or with a False flag, are dropped silently, so callers may
            ' pass any number.
            If intKey >= 1 And intKey <= 24 Then
                If mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub btnFP_Click(sender As Object, e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub

    End Class

End Namespace

Namespace Global.NnsTextBox

    ''' <summary>画面定義の入力項目に使うテキストボックス</summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
    End Class

End Namespace
