Imports System.Windows.Forms
Imports MYOBenterprise

<Collection("gui")>
Public Class SetupTests

    Private Shared Function mainForm() As AccountingLinkMain
        Return MYOBenterprise.My.MyProject.Forms.AccountingLinkMain
    End Function

    ''' <summary>A first start whose wizard is answered with the talreVo and MYOB stand-ins' settings.</summary>
    Friend Shared Function startedGui(Optional host As String = "localhost") As Gui
        Dim gui As New Gui()
        gui.Answers("Enter the hostname") = Gui.Type(host)
        gui.Answers("Please enter your talreVo username") = Gui.Type("apiuser")
        gui.Answers("Please enter your talreVo password") = Gui.Type("apipass")
        gui.Answers("Please enter your MYOB username") = Gui.Type("Administrator")
        Return gui
    End Function

    <Fact>
    Public Sub TestConnectionReachesTheMyobDataFile()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().txt_location_of_data_file.Text = "myob"
                        mainForm().btn_test_connection.PerformClick()
                        Gui.WaitFor(Function() mainForm().txt_test.Text.Contains("Connected to") OrElse mainForm().txt_test.Text.Contains("FAILED"), 20, Function() mainForm().txt_test.Text)
                        Assert.Contains("SUCCESS - Multiple companies found", mainForm().txt_test.Text)
                        Assert.Contains("SUCCESSFUL" & vbNewLine & "Connected to Clearwater Plumbing Pty Ltd", mainForm().txt_test.Text)
                    End Sub)
        End Using
    End Sub

End Class
