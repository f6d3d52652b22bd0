Module Program
    ' The default instance, since the modules reach the main window as Form1.
    Sub Main()
        Application.Run(Form1)
    End Sub
End Module
