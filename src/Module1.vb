''' <summary>
''' Program entry point: enables visual styles and runs FrmMain as the main form.
''' </summary>
Friend Module Module1

    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New FrmMain())
    End Sub

End Module
