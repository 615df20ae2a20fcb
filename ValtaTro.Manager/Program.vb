''' <summary>
''' Runs FrmManager as the main window; Main returns, ending the process, when that window closes.
''' </summary>
Module Program
    Sub Main()
        Application.Run(New FrmManager())
    End Sub
End Module
