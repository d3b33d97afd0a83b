''' <summary>
''' Collects an ID and password, runs the login on a background thread and, once it succeeds, swaps
''' the news panel for motherboard buttons that each open an update dialog. Login events are raised
''' from that thread, so each handler calls a wrapper that queues an X-prefixed method onto the UI
''' thread with BeginInvoke and swallows any exception. The single _Login instance holds the last
''' submitted credentials, which StartUpdate copies into every dialog. Working disables both input
''' groups; success, error or dialog completion enables them again.
''' </summary>
Public Class frmPcManager

    ''' <summary>
    ''' WithEvents binds the Handles clauses below; this one instance serves every login click and
    ''' every update.
    ''' </summary>
    Private WithEvents _Login As New Login

    Public Sub New()
        InitializeComponent()
        ' Wired here rather than by Handles; using both would run the handler twice per click.
        AddHandler btnLogin.Click, AddressOf btnLogin_Click
    End Sub

#Region "Initialization controler"

    Private Sub frmPcManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormTxt()
        DisplayStatus("")
        WebBrowser1.Navigate(My.Resources.LINK_News)
        ' Load does not return, nor show the ready message, until the news page is Complete.
        ' DoEvents keeps the form responsive meanwhile, so clicks may be handled before Load ends.
        While WebBrowser1.ReadyState <> WebBrowserReadyState.Complete
            My.Application.DoEvents()
        End While
        DisplayStatus("程式已完成準備")
    End Sub

    Private Sub SetFormTxt()
        Text = String.Format(My.Resources.TXT_Title, My.Application.Info.Version)
    End Sub
#End Region

#Region "Login controler"

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Or evaluates both sides; either field being empty stops the login before any thread
        ' starts.
        If tbID.Text = "" Or tbPassword.Text = "" Then
            DisplayStatus(My.Resources.MSG_IdAndPasswordCanNotEmpty)
            Return
        End If
        ' Run reads these from the shared instance, and StartUpdate later passes the same values
        ' to the dialog.
        _Login.UserId = tbID.Text
        _Login.UserPassword = tbPassword.Text
        Dim wThread As New System.Threading.Thread(AddressOf _Login.Run)
        ' A background thread does not keep the process alive if the form closes before Run
        ' returns.
        wThread.IsBackground = True
        wThread.Start()
    End Sub

    Private Sub btnCH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCH1000.Click, btnCH900.Click, btnCH885.Click, btnCH950.Click, btnCH1010.Click, btnCH925.Click, btnCH940.Click, btnCH880.Click, btnCH600.Click, btnCH550.Click, btnCH505.Click, btnCH920.Click
        ' Tag holds the model number: btnCH925 sends "925" though its caption reads "925AB".
        StartUpdate(sender.Tag)
    End Sub

    Private Sub StartUpdate(ByVal pMotherboard As String)
        Dim wUpdate As New dialogUpdate
        wUpdate.SelectMotherboard = pMotherboard
        wUpdate.UserId = _Login.UserId
        wUpdate.UserPassword = _Login.UserPassword
        ' A new dialog gets fresh handlers each time; ShowDialog blocks here until that dialog
        ' closes.
        AddHandler wUpdate.Working, AddressOf _Update_Working
        AddHandler wUpdate.WorkComplite, AddressOf _Update_WorkComplite
        wUpdate.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Only sets the wait cursor; enabled state of the groups is left as it is.
    ''' </summary>
    Private Sub _Update_Working()
        DisplayWorking()
    End Sub

    ''' <summary>
    ''' Enables both groups and, through XGuiControl, clears the wait cursor.
    ''' </summary>
    Private Sub _Update_WorkComplite()
        GuiControl(True)
    End Sub

    Private Delegate Sub Delegate_DisplayStatus(ByVal pStatus As String)
    Private Sub DisplayStatus(ByVal pStatus As String)
        Try
            Dim myDelegate As New Delegate_DisplayStatus(AddressOf XDisplayStatus)
            ' Marshals onto the UI thread, so any thread may call this. Without a window handle
            ' BeginInvoke throws and the status is dropped.
            Me.BeginInvoke(myDelegate, pStatus)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XDisplayStatus(ByVal pStatus As String)
        tssStatus.Text = pStatus
        ' DoEvents repaints the status strip at once instead of waiting for the next idle pass.
        My.Application.DoEvents()
    End Sub

    Private Delegate Sub Delegate_DisplayWorking()
    Private Sub DisplayWorking()
        Try
            Dim myDelegate As New Delegate_DisplayWorking(AddressOf XDisplayWorking)
            Me.BeginInvoke(myDelegate)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XDisplayWorking()
        UseWaitCursor = True
        My.Application.DoEvents()
    End Sub

    Private Delegate Sub Delegate_GuiControl(ByVal pEnabled As Boolean)
    Private Sub GuiControl(ByVal pEnabled As Boolean)
        Try
            Dim myDelegate As New Delegate_GuiControl(AddressOf XGuiControl)
            Me.BeginInvoke(myDelegate, pEnabled)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XGuiControl(ByVal pEnabled As Boolean)
        gbUserData.Enabled = pEnabled
        gbMatherboardData.Enabled = pEnabled
        ' The wait cursor is cleared only when enabling, so disabling leaves it unchanged.
        If pEnabled Then UseWaitCursor = False
    End Sub
#End Region

#Region "_Login"

#Region "Event Report"
    Private Sub _Login_CheckComplite() Handles _Login.CheckComplite
        DisplayCheckComplite()
    End Sub

    Private Sub _Login_WorkError(ByVal ex As System.Exception) Handles _Login.WorkError
        ' BeginInvoke runs queued delegates in order, so input is re-enabled before the message
        ' posted below appears.
        DisplayWorkError()
        ' Without an exception, the status text keeps its previous value.
        If ex IsNot Nothing Then
            DisplayStatus(ex.Message)
        End If
    End Sub

    Private Sub _Login_Working() Handles _Login.Working
        GuiControl(False)
    End Sub

    Private Sub _Login_WorkStatus(ByVal pMessage As String) Handles _Login.WorkStatus
        DisplayStatus(pMessage)
    End Sub
#End Region

    Private Delegate Sub Delegate_DisplayCheckComplite()
    Private Sub DisplayCheckComplite()
        Try
            Dim myDelegate As New Delegate_DisplayCheckComplite(AddressOf XDisplayCheckComplite)
            Me.BeginInvoke(myDelegate)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XDisplayCheckComplite()
        gbNews.Visible = False
        gbMatherboardData.Visible = True
        ' Calls XGuiControl directly because this already runs on the UI thread.
        XGuiControl(True)
    End Sub

    Private Delegate Sub Delegate_DisplayWorkError()
    Private Sub DisplayWorkError()
        Try
            Dim myDelegate As New Delegate_DisplayWorkError(AddressOf XDisplayWorkError)
            Me.BeginInvoke(myDelegate)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XDisplayWorkError()
        ' On failure the news panel stays visible; only the input groups come back.
        XGuiControl(True)
    End Sub
#End Region
End Class
