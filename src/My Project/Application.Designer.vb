Namespace My

    ' The start: the compiler's My template supplies Sub Main, which runs this application with
    ' frmStartup's default instance as its main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Iromono.frmStartup
        End Sub

    End Class

End Namespace
