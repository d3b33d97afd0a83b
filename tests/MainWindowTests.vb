''' <summary>
''' Drives frmPcManager through its controls as a user would. Started shows a form and pumps
''' messages until the status bar reaches the text it waits for. SignIn fills the id and password,
''' clicks the sign-in button, and waits for the expected status together with gbUserData enabled
''' again. Each test opens its own form in a Using block, so no state carries over between tests.
''' Test parallelization is switched off for the assembly in Helpers, so only one test at a time
''' pumps this thread's messages.
''' </summary>
Public Class MainWindowTests

    Private Shared Function Started() As frmPcManager
        Dim wForm As New frmPcManager
        wForm.Show()
        ' WaitUntil runs Application.DoEvents, which lets the form's start-up work reach the
        ' status bar. If the wait times out, the assertion reports the status last shown.
        Assert.True(WaitUntil(Function() wForm.tssStatus.Text = "程式已完成準備"), wForm.tssStatus.Text)
        Return wForm
    End Function

    Private Shared Sub SignIn(ByVal pForm As frmPcManager, ByVal pId As String, ByVal pPassword As String, ByVal pStatus As String)
        pForm.tbID.Text = pId
        pForm.tbPassword.Text = pPassword
        pForm.btnLogin.PerformClick()
        ' The wait needs both the given status and gbUserData enabled, so the next step finds the
        ' sign-in controls usable. If the wait times out, the assertion reports the status shown.
        Assert.True(WaitUntil(Function() pForm.tssStatus.Text = pStatus And pForm.gbUserData.Enabled), pForm.tssStatus.Text)
    End Sub

    <Fact>
    Public Sub StartShowsTheVersionedTitleThePictureAndTheNews()
        Using wForm As frmPcManager = Started()
            ' The title is TXT_Title formatted with the application version. The second check
            ' catches a title left with its placeholder unfilled.
            Assert.Equal(String.Format(Program.Resources.TXT_Title, Program.MyProject.Application.Info.Version), wForm.Text)
            Assert.DoesNotContain("{0}", wForm.Text)
            Assert.Equal(New Drawing.Size(304, 227), wForm.PictureBox1.Image.Size)
            Assert.True(wForm.gbNews.Visible)
            Assert.False(wForm.gbMatherboardData.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SignInPutsTheModelsInThePlaceOfTheNews()
        ' The second account's id and password hold characters that a URL reserves.
        For Each wAccount As String() In {New String() {"demo", "demo123"}, New String() {"a&b", "c+d #e"}}
            ' Each account gets a fresh form, so the second sign-in does not start from the first
            ' one's signed-in state.
            Using wForm As frmPcManager = Started()
                SignIn(wForm, wAccount(0), wAccount(1), "帳號檢驗成功!")
                Assert.True(wForm.gbMatherboardData.Visible And wForm.gbMatherboardData.Enabled)
                Assert.False(wForm.gbNews.Visible)
                Assert.False(wForm.UseWaitCursor)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub EmptyOrRefusedSignInLeavesTheSignInUsable()
        Using wForm As frmPcManager = Started()
            ' An empty password ends the sign-in at once: the status becomes the empty-field
            ' message.
            SignIn(wForm, "demo", "", Program.Resources.MSG_IdAndPasswordCanNotEmpty)
            ' Nothing is sent: a sign-in would report that it checks the account.
            WaitUntil(Function() False, 1)
            Assert.Equal(Program.Resources.MSG_IdAndPasswordCanNotEmpty, wForm.tssStatus.Text)

            ' The status becomes the refusal text that the service sends as its response body for
            ' a wrong password.
            SignIn(wForm, "demo", "wrong", "Wrong account or password!")
            Assert.False(wForm.gbMatherboardData.Visible)
            Assert.True(wForm.btnLogin.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EachModelOpensTheUpdateDialogForItsTagWithThePorts()
        Using wForm As frmPcManager = Started()
            SignIn(wForm, "demo", "demo123", "帳號檢驗成功!")
            Dim wTags As New List(Of String)
            Dim wSeen As New List(Of String)
            ' Each click's dialog is open while PerformClick runs. The timer's ticks on this
            ' thread read the dialog's model, user, ports and selected index, then close it.
            Dim wTimer As New Timer With {.Interval = 100}
            AddHandler wTimer.Tick, Sub()
                                        For Each wOpen As Form In Application.OpenForms
                                            Dim wDialog As dialogUpdate = TryCast(wOpen, dialogUpdate)
                                            If wDialog IsNot Nothing Then
                                                Dim wPorts As New List(Of String)
                                                For Each wPort As String In wDialog.cboPorts.Items
                                                    wPorts.Add(wPort)
                                                Next
                                                wSeen.Add(String.Format("{0} {1} {2} {3}", wDialog.SelectMotherboard, wDialog.UserId, String.Join(",", wPorts), wDialog.cboPorts.SelectedIndex))
                                                wDialog.Close()
                                                ' Closing the dialog changes Application.OpenForms,
                                                ' so the loop stops at the first dialog it finds.
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            wTimer.Start()
            For Each wGroup As Control In wForm.gbMatherboardData.Controls
                For Each wButton As Button In wGroup.Controls
                    wTags.Add(String.Format("{0} demo {1} 0", wButton.Tag, String.Join(",", IO.Ports.SerialPort.GetPortNames())))
                    wButton.PerformClick()
                Next
            Next
            wTimer.Stop()
            ' The model groups hold twelve buttons in all. Comparing the two lists also checks
            ' that the dialogs appeared in button order.
            Assert.Equal(12, wTags.Count)
            Assert.Equal(wTags, wSeen)
        End Using
    End Sub

End Class
