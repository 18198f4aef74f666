' Keeps the list of talreVo hosts held in AccountingLinkMain.parsedData, where the HOSTS, TYPES,
' USERNAMES and PASSWORDS sections share one numeric host ID as their key, and lets the user add,
' edit, test or remove hosts. Adding a host runs a chain of input boxes, saves the new entries
' through common.iniSave, then rebuilds the grid with loadHosts. The grid's button columns send
' clicks to CellClick by column index, so loadHosts and CellClick must agree on the column order.
' WndProc masks the password prompts by finding their windows by exact title and setting a
' password character on each window's first child.
Option Explicit On

Public Class chooseTalrevoHosts
    Public common As New Common
    ''' <summary>
    ''' Character code for '*', passed as the mask character with EM_SETPASSWORDCHAR.
    ''' </summary>
    Const asteriskKeyCode As Integer = &H2A
    Public Const EM_SETPASSWORDCHAR As Integer = &HCC
    Public Const WM_CREATE As Integer = &H1
    ''' <summary>
    ''' Found by WndProc and cleared once masking has been sent, so each prompt window is masked
    ''' only one time.
    ''' </summary>
    Dim windowHandle As Integer
    Dim windowHandle2 As Integer
    Public Const GW_CHILD As Integer = 5
    Dim returnedPW As String


    ''' <summary>
    ''' Base handling runs first. Then, when the message result equals the WM_CREATE value, the two
    ''' prompts are looked up by title. The first title must match the InputBox title used for the
    ''' password at the end of the add flow, or no masking happens. FindWindow gives 0 when nothing
    ''' matches, and the &gt; 0 checks skip that case.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Result.ToInt32 = WM_CREATE Then
            windowHandle = FindWindow(vbNullString, "Please enter your talreVo password")
            windowHandle2 = FindWindow(vbNullString, "Please enter your MYOB password")
        End If
        If windowHandle > 0 Then
            setPassword()
            windowHandle = 0
        End If
        If windowHandle2 > 0 Then
            setPassword2()
            windowHandle2 = 0
        End If
    End Sub
    ''' <summary>
    ''' GetWindow with GW_CHILD (5) takes the prompt's first child window, which is treated as its
    ''' text box, and gives it '*' as the password character.
    ''' </summary>
    Public Sub setPassword()
        Dim hwndEdit As Integer
        hwndEdit = GetWindow(windowHandle, GW_CHILD)
        SendMessage(hwndEdit, EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub
    Public Sub setPassword2()
        Dim hwndEdit As Integer
        hwndEdit = GetWindow(windowHandle2, GW_CHILD)
        SendMessage(hwndEdit, EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub


    ''' <summary>
    ''' Returns the key names of HOSTS with duplicates dropped, as an untyped ArrayList. The list is
    ''' empty when the section is missing, so callers can rely on Count = 0.
    ''' </summary>
    Public Function getHostIDs()
        Dim idArray As New ArrayList

        'get a list of all HOST ID's in current ini file
        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each KeyData As IniParser.Model.KeyData In AccountingLinkMain.parsedData("HOSTS")
                If Not idArray.Contains(KeyData.KeyName) Then
                    idArray.Add(KeyData.KeyName)
                End If
            Next
        End If
        'Return ID array
        Return idArray
    End Function
    ''' <summary>
    ''' The new ID is the highest existing numeric ID plus one. IDs 1, 2 and 5 give 6, and no hosts
    ''' gives 1. CInt throws on any key name that is not a number.
    ''' </summary>
    Private Sub btnAddsimPROHost_Click(sender As Object, e As EventArgs) Handles btnAddsimPROHost.Click


        Dim idArray As New ArrayList

        idArray = getHostIDs()

        Dim highestID As Integer = 0
        For i = 0 To idArray.Count - 1
            If CInt(idArray.Item(i)) > highestID Then
                highestID = CInt(idArray.Item(i))
            End If
        Next

        Dim newHostID As String = highestID + 1
        Dim newHostName As String = ""


        ' Existing host values are grouped by TYPES value: 0 is an Enterprise hostname, 1 to 3 a
        ' lite ID, and 4 or more a Streamline ID. Duplicate checks below therefore only compare
        ' against hosts of the same type.
        Dim hostArray As New ArrayList
        Dim liteHostArray As New ArrayList
        Dim streamlineHostArray As New ArrayList

        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each KeyData As IniParser.Model.KeyData In AccountingLinkMain.parsedData("HOSTS")

                If CDbl(AccountingLinkMain.parsedData("TYPES")(KeyData.KeyName)) = 0 Then
                    hostArray.Add(KeyData.Value)
                ElseIf CDbl(AccountingLinkMain.parsedData("TYPES")(KeyData.KeyName)) < 4 Then
                    liteHostArray.Add(KeyData.Value)
                Else
                    streamlineHostArray.Add(KeyData.Value)
                End If
            Next
        End If
        ' If the dialog is not confirmed with OK, hostType stays 0 and the Enterprise prompt is
        ' used.
        Dim hostType As Integer = 0
        If Dialogboxform.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            hostType = Dialogboxform.cb_initial_talrevo_version.SelectedIndex
        End If


        ' i2 counts answered prompts, so later prompts quote the rejected duplicate. success turns
        ' False when the user leaves the box empty or cancels, since InputBox then returns "", and
        ' everything after is skipped.
        Dim i2 As Integer = 0
        Dim success As Boolean = True
        If hostType = 0 Then
            While (newHostName = "" Or hostArray.Contains(newHostName)) And success = True
                If i2 = 0 Then
                    newHostName = InputBox("Enter the hostname or IP address for your talreVo Installation:", "Enter the hostname or IP address")
                Else
                    newHostName = InputBox("Host '" & newHostName & "' has already being Entered.  Please enter the hostname or IP address for your talreVo Installation:", "Enter the hostname or IP address")
                End If
                If newHostName <> "" Then
                    newHostName = newHostName.Replace("http://", "")
                    newHostName = newHostName.Replace("https://", "")
                    Dim pos As Integer = newHostName.IndexOf("/")
                    If pos >= 0 Then
                        Dim remPath As String = newHostName.Substring(pos)
                        newHostName = newHostName.Replace(remPath, "")

                    End If
                    i2 = i2 + 1
                Else
                    success = False
                    Exit While
                End If
            End While
        ElseIf hostType < 4 Then
            While (newHostName = "" Or liteHostArray.Contains(newHostName)) And success = True
                If i2 = 0 Then
                    newHostName = InputBox("Enter your talreVo lite ID:", "Enter your talreVo lite ID")
                Else
                    newHostName = InputBox("The talreVo Lite ID '" & newHostName & "' has already being used.  Please enter your talreVo Lite ID:", "Enter your talreVo lite ID")
                End If
                If newHostName <> "" Then

                    i2 = i2 + 1
                Else
                    success = False
                    Exit While
                End If
            End While

        Else
            While (newHostName = "" Or streamlineHostArray.Contains(newHostName)) And success = True
                If i2 = 0 Then
                    newHostName = InputBox("Enter your talreVo Streamline Admin ID:", "Enter your talreVo Streamline Admin ID")
                Else
                    newHostName = InputBox("The Streamline Admin ID '" & newHostName & "' has already being used.  Please enter your talreVo Streamline Admin ID:", "Enter your talreVo Streamline Admin ID")
                End If
                If newHostName <> "" Then

                    i2 = i2 + 1
                Else
                    success = False
                    Exit While
                End If
            End While
        End If

        ' Username and password are asked only after a unique name is accepted. A blank answer at
        ' either prompt saves nothing. Otherwise all four sections get the same new ID, with the
        ' password stored encrypted.
        If success = True Then
            Me.Activate()
            Me.BringToFront()
            Dim newUsername As String = InputBox("Please enter your talreVo username (The username you use to log into talreVo):", "Please enter your talreVo username")
            If newUsername <> "" Then
                Me.Activate()
                Me.BringToFront()
                Dim newPassword As String = InputBox("Please enter your talreVo password (The Password you use to log into talreVo):", "Please enter your talreVo password")
                If newPassword <> "" Then
                    'parse success!
                    common.iniSave("HOSTS", newHostID, newHostName)
                    common.iniSave("USERNAMES", newHostID, newUsername)
                    common.iniSave("PASSWORDS", newHostID, Crypto.Encrypt(newPassword, "YOUR_ENCRYPTION_KEY"))
                    common.iniSave("TYPES", newHostID, hostType)

                End If
            End If
        End If
        ' Runs whether or not a host was saved.
        loadHosts()

    End Sub


    ''' <summary>
    ''' Clears and refills the grid. The first time hosts exist and the grid still has only its
    ''' three designer columns, Type, Edit, Test and Remove are appended at indexes 3 to 6. The
    ''' count check stops them from being added again on later reloads.
    ''' </summary>
    Public Sub loadHosts()
        Dim idArray As New ArrayList
        idArray = getHostIDs()
        dgv_talreVoHosts.Rows.Clear()
        If idArray.Count > 0 Then
            If dgv_talreVoHosts.Columns.Count = 3 Then
                Dim btn_editColumn As New DataGridViewTextBoxColumn()
                dgv_talreVoHosts.Columns.Add(btn_editColumn)
                btn_editColumn.HeaderText = "Type"
                btn_editColumn.Name = "type"

                Dim btn_editColumn2 As New DataGridViewButtonColumn()
                dgv_talreVoHosts.Columns.Add(btn_editColumn2)
                btn_editColumn2.HeaderText = "Edit talreVo Host"
                btn_editColumn2.Text = "Edit"
                btn_editColumn2.Name = "btn_editHost"
                btn_editColumn2.UseColumnTextForButtonValue = True

                Dim btn_editColumn3 As New DataGridViewButtonColumn()
                dgv_talreVoHosts.Columns.Add(btn_editColumn3)
                btn_editColumn3.HeaderText = "Test talreVo Host"
                btn_editColumn3.Text = "Test"
                btn_editColumn3.Name = "btn_testHost"
                btn_editColumn3.UseColumnTextForButtonValue = True

                If idArray.Count > 0 Then
                    Dim btn_editColumn5 As New DataGridViewButtonColumn()
                    dgv_talreVoHosts.Columns.Add(btn_editColumn5)
                    btn_editColumn5.HeaderText = "Remove talreVo Host"
                    btn_editColumn5.Text = "Remove"
                    btn_editColumn5.Name = "btn_removeHost"
                    btn_editColumn5.UseColumnTextForButtonValue = True
                End If
            End If
        End If

        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each KeyData As IniParser.Model.KeyData In AccountingLinkMain.parsedData("HOSTS")
                Dim newType As String = ""
                ' TYPES values 0 to 3 get a label. Any other value leaves the Type cell blank.
                Select Case AccountingLinkMain.parsedData("TYPES")(KeyData.KeyName)


                    Case 0
                        newType = "talreVo Enterprise"
                    Case 1
                        newType = "talreVo Streamline Australia"
                    Case 2
                        newType = "talreVo Streamline UK"
                    Case 3
                        newType = "talreVo Streamlink New Zealand"
                End Select

                ' Cells are the ID, the stored host value, an untested result of False in column
                ' 2, and the type label.
                Dim newRow As Object() = {KeyData.KeyName, KeyData.Value, False, newType}
                dgv_talreVoHosts.Rows.Add(newRow)

            Next
        End If

    End Sub

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        loadHosts()
    End Sub

    Private Sub dgv_talreVoHosts_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgv_talreVoHosts.CellClick
        If e.RowIndex >= 0 Then
            ' Column 0 holds the host ID, which is the key into every INI section.
            Dim hostID As String = dgv_talreVoHosts.Rows(e.RowIndex).Cells(0).Value 'get host id frm first column
            ' Edit button: fills the editHost form with the stored values, decrypting the password
            ' first, and shows it without waiting for it to close.
            If e.ColumnIndex = 4 Then
                editHost.txt_hostID.Text = hostID
                editHost.txt_host.Text = common.iniLoad("HOSTS", hostID)
                editHost.txt_username.Text = common.iniLoad("USERNAMES", hostID)
                editHost.txt_password.Text = Crypto.Decrypt(common.iniLoad("PASSWORDS", hostID), "YOUR_ENCRYPTION_KEY")
                editHost.Show()
            End If

            ' Test button: writes the result of testHost into the row's column 2.
            If e.ColumnIndex = 5 Then
                If testHost(hostID) Then
                    dgv_talreVoHosts.Rows(e.RowIndex).Cells(2).Value = True
                Else
                    dgv_talreVoHosts.Rows(e.RowIndex).Cells(2).Value = False
                End If

            End If

            ' Host ID 0 cannot be removed and gets a message instead. Other hosts are removed from
            ' all four sections in memory, and then the whole parsed file is saved to the settings
            ' path. The grid reloads even when the user answers No.
            If e.ColumnIndex = 6 And CDbl(hostID) > 0 Then
                If MessageBox.Show("Are you sure you wish to delete this Host?", "Delete talreVo Host", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    AccountingLinkMain.parsedData("HOSTS").RemoveKey(hostID)
                    AccountingLinkMain.parsedData("TYPES").RemoveKey(hostID)
                    AccountingLinkMain.parsedData("USERNAMES").RemoveKey(hostID)
                    AccountingLinkMain.parsedData("PASSWORDS").RemoveKey(hostID)
                    AccountingLinkMain.parser.SaveFile(AccountingLinkMain.settingsPath & "\" & AccountingLinkMain.settingsFileName, AccountingLinkMain.parsedData)
                End If
                loadHosts()
            ElseIf e.ColumnIndex = 6 Then
                MsgBox("Unable to Remove this Host.")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Brings the main form forward and refreshes its host dropdown before this form closes.
    ''' </summary>
    Private Sub btn_cancel_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        AccountingLinkMain.Activate()
        AccountingLinkMain.BringToFront()
        common.fillMultiHostDropdown()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tests the host stored under hostID (HOSTS, USERNAMES, PASSWORDS, TYPES) with its own
    ''' username and password: True when talreVo answers its version check without an error (a
    ''' wrong login is answered with one). Type 0 is Enterprise; the others are Streamline.
    ''' </summary>
    Function testHost(ByVal hostID As String) As Boolean
        Dim host As String = common.iniLoad("HOSTS", hostID)
        ' Hosts of any type other than "0" connect to the shared simPROstreamline_webaddress
        ' rather than their stored value.
        If common.iniLoad("TYPES", hostID) <> "0" Then host = AccountingLinkMain.simPROstreamline_webaddress
        Try
            Dim talreVo As New sellaRio.connection(common.iniLoad("USERNAMES", hostID), Crypto.Decrypt(common.iniLoad("PASSWORDS", hostID), "YOUR_ENCRYPTION_KEY"), host.Replace("https://", ""))
            talreVo.establishConnection()
            Return talreVo.errors.Count = 0
        Catch ex As Exception
            common.writeLogToTalreVo("", "Error", "talreVo Host Test failed: " & ex.Message, 0, "")
            Return False
        End Try
    End Function
End Class
