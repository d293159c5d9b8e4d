' The stand-in of ArcMap (the start): Sub Main puts its folder on PATH, registers the parts, starts them and shows the window.

Module Program

    <STAThread()>
    Sub Main(ByVal args() As String)
        Environment.SetEnvironmentVariable("PATH", Parts.Folder & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        ' Windows always names its temporary folder in TEMP; the parts put their scratch grids there.
        If Environ("TEMP") = "" Then Environment.SetEnvironmentVariable("TEMP", Path.GetTempPath())
        Application.EnableVisualStyles()
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, Sub(sender, e) Parts.ShowError(e.Exception)
        AddHandler Application.Idle, AddressOf EnableBeneathHiddenModals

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

    Private ReadOnly m_ModalForms As New List(Of Form)

    ''' <summary>A part's modal form that hides itself (Hide, or its Closing cancelled) ends its modal
    ''' loop, but Mono then leaves the forms beneath it disabled, where Windows enables them again. So,
    ''' once such a form is hidden, the modal form beneath it is enabled, or every shown form when no
    ''' modal form is left.</summary>
    Private Sub EnableBeneathHiddenModals(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible AndAlso Not m_ModalForms.Contains(f) Then m_ModalForms.Add(f)
        Next
        If m_ModalForms.RemoveAll(Function(f) f.IsDisposed OrElse Not f.Visible) = 0 Then Return
        If m_ModalForms.Count > 0 Then
            m_ModalForms(m_ModalForms.Count - 1).Enabled = True
        Else
            For Each f As Form In Application.OpenForms
                If f.Visible Then f.Enabled = True
            Next
        End If
    End Sub

End Module
