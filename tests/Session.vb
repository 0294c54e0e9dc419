''' <summary>
''' What the tests share: a balance stand-in started with a test's options in a temporary folder,
''' the form made there as Sub Main makes it, its message boxes and file dialogs answered.
''' </summary>
Public Class Session
    Implements IDisposable

    Public Form As Form1
    ''' <summary>The text of each message box shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers for the next message boxes; OK once it is empty.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>The path typed into the next file dialog.</summary>
    Public FilePath As String
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Private ReadOnly balance As Process
    Private ReadOnly answerer As New Timer With {.Interval = 100}
    Private ReadOnly answered As New HashSet(Of Form)

    Public Sub New(ParamArray options As String())
        IO.Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        Dim exe = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "Balance.exe")
        balance = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", options)) With {
            .WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True})
        balance.StandardOutput.ReadLine()
        Global.WindowsApplication1.My.MySettings.Default.Reset()
        AddHandler answerer.Tick, AddressOf Answer
        answerer.Start()
        Restart()
    End Sub

    ''' <summary>Closes the form, if any, and makes a new one, as a new start of the program does.</summary>
    Public Sub Restart()
        If Form IsNot Nothing Then
            Form.Close()
            Global.WindowsApplication1.My.MySettings.Default.Reload()
        End If
        Form = New Form1()
        Form.OpenFileDialog1.InitialDirectory = Folder
        Form.SaveFileDialog1.InitialDirectory = Folder
        SerialPortEvents.Watch(Form.SerialPort1)
        Form.Show()
        Application.DoEvents()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each shown As Form In Application.OpenForms
            If answered.Contains(shown) Then
                Continue For
            ElseIf shown.GetType().Name.Contains("MessageBox") Then
                answered.Add(shown)
                Messages.Add(shown.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(shown))
                shown.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                Exit For
            ElseIf shown.GetType().Name = "DialogForm" Then
                answered.Add(shown)
                Dim controls = All(shown)
                controls.Find(Function(c) c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = FilePath
                Dim ok As Button = controls.Find(Function(c) TypeOf c Is Button AndAlso (c.Text = "Open" Or c.Text = "Save"))
                shown.BeginInvoke(New Action(AddressOf ok.PerformClick))
                Exit For
            End If
        Next
    End Sub

    Private Shared Function All(parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(All(child))
        Next
        Return found
    End Function

    ''' <summary>The drop-down list beside the label that starts with a function's display.</summary>
    Public Function Choice(display As String) As ComboBox
        For Each page As TabPage In Form.TabControl1.TabPages
            For i = 0 To page.Controls.Count - 1
                If TypeOf page.Controls(i) Is Label AndAlso page.Controls(i).Text.StartsWith(display & " ") Then
                    Return page.Controls(i + 1)
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        answerer.Stop()
        Form.Close()
        Form.Dispose()
        balance.Kill()
        balance.WaitForExit()
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
