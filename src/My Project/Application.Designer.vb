Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.VB.NET_POS_Device_Sample.Form1
        End Sub
    End Class
End Namespace
