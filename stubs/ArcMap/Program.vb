' Host stand-in: starts the application with the add-ins it finds and shows its main window. An
' optional argument names a document to open.
Module Program
    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        ' An add-in's error in a click or menu handler is shown, as the host does, instead of ending the host.
        AddHandler Application.ThreadException, Sub(sender, e) MsgBox(e.Exception.ToString, MsgBoxStyle.Critical, "ArcMap")
        Dim pApp As New ArcMapApplication
        pApp.Startup()
        If args.Length > 0 Then pApp.OpenDocument(args(0))
        Application.Run(pApp.MainForm)
        pApp.Shutdown()
    End Sub
End Module
