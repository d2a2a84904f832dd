Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PC_Information_Application.Form1
        End Sub
    End Class
End Namespace
