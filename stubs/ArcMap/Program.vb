' The stand-in of ArcMap (the start): Sub Main puts its folder on PATH, registers the parts, starts them and shows the window.

Module Program

    <STAThread()>
    Sub Main(ByVal args() As String)
        Environment.SetEnvironmentVariable("PATH", Parts.Folder & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Application.EnableVisualStyles()
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, Sub(sender, e) Parts.ShowError(e.Exception)

        Parts.LoadAll()
        Dim app As New ArcMapApplication
        Dim form As New MainForm(app)
        app.StartExtensions()
        form.ShowToolBars()
        If args.Length > 0 AndAlso Not app.IsShutDown Then
            Try
                app.OpenDocument(args(0))
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
        End If
        If Not app.IsShutDown Then Application.Run(form)
    End Sub

End Module
