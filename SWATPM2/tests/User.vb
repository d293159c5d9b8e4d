Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Plays the user for the windows a job shows while it runs: answers each message box (keeping its
''' text) and hands each other window to the action given for its title.
''' </summary>
Friend Class User
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Actions As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly m_Answers As New Queue(Of String)
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private ReadOnly m_Shown As New HashSet(Of Form)
    Private WithEvents m_Timer As New Timer With {.Interval = 50, .Enabled = True}

    ''' <summary>The buttons to press in the next message boxes, in order (else the first button).</summary>
    Public Sub Answers(ParamArray buttons As String())
        For Each b As String In buttons
            m_Answers.Enqueue(b)
        Next
    End Sub

    Public Sub [On](ByVal title As String, ByVal action As Action(Of Form))
        m_Actions(title) = action
    End Sub

    Private Sub Look(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            m_Shown.Add(f)
            If Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
            Dim t As Type = f.GetType()
            If t.Name = "MessageBoxForm" Then
                m_Seen.Add(f)
                Messages.Add(CStr(t.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim buttons As Button() = t.GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Dim pick As Button = buttons(0)
                If m_Answers.Count > 0 Then pick = buttons.First(Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = m_Answers.Peek())
                If m_Answers.Count > 0 Then m_Answers.Dequeue()
                f.BeginInvoke(New Action(AddressOf pick.PerformClick))
            ElseIf m_Actions.ContainsKey(f.Text) Then
                m_Seen.Add(f)
                ' A dialog closed with Close() after ShowDialog is only hidden: shown again, it is new.
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then m_Seen.Remove(f)
                Dim act As Action(Of Form) = m_Actions(f.Text)
                f.BeginInvoke(New Action(Sub() act(f)))
            End If
        Next
    End Sub

    ''' <summary>Runs a job with a viewer in notepad's place that notes the file it is to show, and
    ''' returns that file's path ("" if none was shown within 5 s).</summary>
    Public Function Viewed(ByVal sDir As String, ByVal job As Action) As String
        Dim sViewer As String = Path.Combine(sDir, "viewer")
        Directory.CreateDirectory(sViewer)
        File.WriteAllText(Path.Combine(sViewer, "notepad.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & sViewer & "/shown.txt""" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(sViewer, "notepad.exe")).WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sViewer & Path.PathSeparator & sPath)
        Try
            job()
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
        Dim sShown As String = Path.Combine(sViewer, "shown.txt")
        For i As Integer = 1 To 50
            If File.Exists(sShown) AndAlso File.ReadAllText(sShown).Length > 0 Then Return File.ReadAllText(sShown)
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    ''' <summary>Also disposes the windows shown that are still undisposed (kept by the parts'
    ''' globals): finalized at unload instead, with the drawing library gone, an owned one fails to
    ''' lay out its owner and the run fails.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        For Each f As Form In m_Shown
            If Not f.IsDisposed Then f.Dispose()
        Next
    End Sub

End Class
