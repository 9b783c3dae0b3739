Namespace My

    'The project's part of My.MyApplication; the compiler's My template supplies the rest,
    'Sub Main included.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.QuickCommandsUpdate.frmEditor
        End Sub
    End Class
End Namespace
