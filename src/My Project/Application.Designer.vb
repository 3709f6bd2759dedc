Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.GPIB_Test2.Form1
        End Sub
    End Class
End Namespace
