''' <summary>
''' The three window calls that mask the password typed into the named InputBox prompts
''' (WndProc of AccountingLinkMain and chooseTalrevoHosts), made through the program's own forms
''' because the Windows DLL user32 is not there under Mono. A window handle is a form's or a
''' control's Handle.
''' </summary>
Module PasswordPromptWindows

    ''' <summary>
    ''' The open form whose title is lpWindowName, or zero when none is open.
    ''' </summary>
    Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
        For Each prompt As Form In Application.OpenForms
            If prompt.Text = lpWindowName Then Return prompt.Handle.ToInt32
        Next
        Return 0
    End Function

    ''' <summary>
    ''' With GW_CHILD, the prompt's text box, the one the answer is typed into; zero when it has none.
    ''' </summary>
    Function GetWindow(ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
        Dim prompt As Control = Control.FromHandle(New IntPtr(hwnd))
        If prompt IsNot Nothing Then
            For Each box As TextBox In prompt.Controls.OfType(Of TextBox)()
                Return box.Handle.ToInt32
            Next
        End If
        Return 0
    End Function

    ''' <summary>
    ''' EM_SETPASSWORDCHAR makes the text box show the character wParam in place of what is typed.
    ''' </summary>
    Function SendMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim box As TextBox = TryCast(Control.FromHandle(New IntPtr(hwnd)), TextBox)
        If box IsNot Nothing AndAlso wMsg = AccountingLinkMain.EM_SETPASSWORDCHAR Then box.PasswordChar = ChrW(wParam)
        Return 0
    End Function

    ''' <summary>
    ''' Under Mono a form's WndProc sees no message while an InputBox is open, so the masking that
    ''' the WndProc overrides do runs from the application's message filter, which sees the prompt's
    ''' own messages.
    ''' </summary>
    Class PasswordPromptFilter
        Implements IMessageFilter

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            For Each title As String In {"Please enter your talreVo password", "Please enter your MYOB password", "Please enter your proxy password"}
                Dim prompt As Integer = FindWindow(Nothing, title)
                If prompt > 0 Then SendMessage(GetWindow(prompt, AccountingLinkMain.GW_CHILD), AccountingLinkMain.EM_SETPASSWORDCHAR, AscW("*"c), 0)
            Next
            Return False
        End Function
    End Class

End Module
