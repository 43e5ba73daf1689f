Namespace My
    Partial Friend Class MyApplication
        'Starts the program with frmMain as its main form.
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ProxyToy.frmMain
        End Sub
    End Class
End Namespace
