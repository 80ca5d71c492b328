Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            ' The main window is the same form that DefInstance returns.
            Me.MainForm = Global.Camera.Form1.DefInstance
        End Sub
    End Class
End Namespace
