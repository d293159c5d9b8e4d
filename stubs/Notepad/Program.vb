' Stand-in for Windows' Notepad: shows the text file named on its command line, read-only.

Module Program

    <STAThread()>
    Sub Main(ByVal args() As String)
        ' As Notepad, the whole command line is the file's path.
        Dim sPath As String = String.Join(" ", args)
        Dim frm As New Form With {.Text = Path.GetFileName(sPath.Replace("\"c, "/"c)) & " - Notepad", .Width = 800, .Height = 600}
        Dim txt As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
        txt.Text = File.ReadAllText(sPath)
        frm.Controls.Add(txt)
        AddHandler frm.Shown, Sub(sender, e) txt.Select(0, 0)
        Application.Run(frm)
    End Sub

End Module
