Namespace My

    ''' <summary>
    ''' The start: the default instance of mFrmSK5108 is the main form.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SK5108.mFrmSK5108
            ' Under Mono the application context outlives its main form: end the loop with it.
            AddHandler Me.MainForm.FormClosed, Sub() Global.System.Windows.Forms.Application.ExitThread()
        End Sub

    End Class

End Namespace
