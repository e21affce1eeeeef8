' Host stand-in: starts the application with the add-ins it finds and shows its main window. An
' optional argument names a document to open.
Module Program
    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim pApp As New ArcMapApplication
        pApp.Startup()
        If args.Length > 0 Then pApp.OpenDocument(args(0))
        Application.Run(pApp.MainForm)
        pApp.Shutdown()
    End Sub
End Module
