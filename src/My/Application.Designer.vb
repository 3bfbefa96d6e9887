Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SamplePg_VbNet.frmMain
        End Sub
    End Class
End Namespace
