Option Strict On
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MT2125.mFrmMT2125
        End Sub

        ''' <summary>
        ''' Mono raises Shown within Show, so the whole session runs there and the main form is
        ''' closed when Show returns; a message loop is run only while it is still open.
        ''' </summary>
        Protected Overrides Sub OnRun()
            OnCreateMainForm()
            Me.MainForm.Show()
            If Not Me.MainForm.IsDisposed Then Global.System.Windows.Forms.Application.Run(Me.MainForm)
        End Sub
    End Class

End Namespace
