Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Runs the program's own forms on a UI thread of their own (so each run gets new default form
''' instances) with a settings folder of its own, and answers the modal windows they open by title.
''' A window with no answer is closed with Cancel; every window seen is kept in Seen.
''' </summary>
Public Class Gui
    Public ReadOnly Answers As New Dictionary(Of String, Action(Of Form))
    Public ReadOnly Seen As New List(Of String)
    Public ReadOnly SettingsFolder As String

    Public Sub New()
        Dim dataHome = Path.Combine(Path.GetTempPath(), "gui_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dataHome)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataHome)
        SettingsFolder = Path.Combine(dataHome, "talreVo")
    End Sub

    ''' <summary>Types text into the window's text box and presses OK.</summary>
    Public Shared Function Type(text As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of TextBox)().First().Text = text
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    Public Shared ReadOnly Ok As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.OK

    ''' <summary>Lets the UI thread work (background workers report back through it) until the condition holds.</summary>
    Public Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30, Optional shown As Func(Of String) = Nothing)
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(condition(), "The condition did not come true in time. " & If(shown Is Nothing, "", shown()))
    End Sub

    Public Sub Run(body As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                 ' Mono posts to every such context (BackgroundWorker completions) through one control made on
                                 ' the first UI thread, which is gone by the next run: each run's thread gets its own.
                                 Dim poster As New Control()
                                 poster.CreateControl()
                                 GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, poster)
                                 Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler timer.Tick, Sub() answerOpenForms()
                                 timer.Start()
                                 Try
                                     body()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                                 timer.Stop()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     f.Dispose()
                                 Next
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not ui.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("The form did not finish; windows seen: " & String.Join(" / ", Seen))
        If failure IsNot Nothing Then Throw New Exception(failure.Message & " (windows seen: " & String.Join(" / ", Seen) & ")", failure)
    End Sub

    Private Sub answerOpenForms()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal OrElse Not f.Visible OrElse f.Tag Is Me Then Continue For
            f.Tag = Me
            Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(f.Text & If(message Is Nothing, "", ": " & CStr(message.GetValue(f))))
            Dim answer = Answers.FirstOrDefault(Function(a) f.Text.StartsWith(a.Key)).Value
            If answer Is Nothing Then f.DialogResult = DialogResult.Cancel Else answer(f)
        Next
    End Sub
End Class

''' <summary>The tests that open the program's forms run one at a time (they share XDG_DATA_HOME).</summary>
<CollectionDefinition("gui", DisableParallelization:=True)>
Public Class GuiCollection
End Class

''' <summary>The program's main form on the current UI thread (its default instance, which Common reaches), and its keys.</summary>
Public Module ProgramForms
    Public Function mainForm() As MYOBenterprise.AccountingLinkMain
        Return MYOBenterprise.My.MyProject.Forms.AccountingLinkMain
    End Function

    ''' <summary>Presses keys on the main form, as KeyDownIntercept receives them.</summary>
    Public Sub press(keys As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mainForm(), {New KeyEventArgs(keys)})
    End Sub
End Module
