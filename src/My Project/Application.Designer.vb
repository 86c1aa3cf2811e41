'------------------------------------------------------------------------------
' アプリケーション フレームワークの設定 (起動フォーム mFrmH7633DK)
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.H7633DK.mFrmH7633DK
            ' Mono ignores Close() on a disabled form, and a main form that closes inside the
            ' print-range dialog's modal loop leaves the application's loop running. So the form is
            ' enabled while it loads (its Load may close it), disabled again while its Shown handler
            ' holds the dialog, and closed as its own code asks once that handler has returned.
            Me.MainForm.Enabled = True
            AddHandler Me.MainForm.Load, Sub() Me.MainForm.Enabled = False
            AddHandler Me.MainForm.Shown, Sub()
                                               Me.MainForm.Enabled = True
                                               Me.MainForm.Close()
                                           End Sub
        End Sub

    End Class

End Namespace
