''' <summary>
''' Dialog that lets the user pick a serial port, hands the caller's board and credential fields to
''' an UpdateProcess and shows that process's progress until it finishes. Each UpdateProcess event
''' goes to a Display method, which posts the matching X method through BeginInvoke so that controls
''' change on the form's thread. The form refuses to close while the process reports IsWork. On
''' completion it deletes working files under a folder in the application directory, shows a success
''' or error box, raises WorkComplite and closes itself. Callers must set the public fields before
''' the user presses Start, because they are copied only at that moment.
''' </summary>
Public Class dialogUpdate

  ''' <summary>
  ''' SelectMotherboard also builds the window title and names one of the .bin files deleted at
  ''' completion.
  ''' </summary>
  Public SelectMotherboard As String = ""  '選擇的主機板
  Public SystemId As String = ""
  Public SystemPassword As String = ""
  Public UserId As String = ""
  Public UserPassword As String = ""
  ''' <summary>
  ''' Copied unchanged into the update process; 2 is used when the caller sets nothing.
  ''' </summary>
  Public Server As Int16 = 2
  Private WithEvents _UpdateProcess As New UpdateProcess

  ''' <summary>搜尋到 Port Nam : String</summary>
  Public Event SearchPort(ByVal pPortName As String)
  ''' <summary>工作中</summary>
  Public Event Working()     '工作中
  ''' <summary>工作完成</summary>
  Public Event WorkComplite()      '工作完成

  Public Sub New()
    InitializeComponent()
    AddHandler Me.FormClosing, AddressOf dialogUpdate_FormClosing
    AddHandler Me.Load, AddressOf dialogUpdate_Load
    AddHandler btnStart.Click, AddressOf btnStart_Click
  End Sub

  Private Sub dialogUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    ' Only ports present when the dialog loads are listed; with none, the box stays empty and
    ' Start passes an empty port name.
    cboPorts.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames)
    If cboPorts.Items.Count > 0 Then cboPorts.SelectedIndex = 0
  End Sub

  ''' <summary>The dialog stays open while an update runs.</summary>
  Private Sub dialogUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    ' XDisplayComplite's own Me.Close also passes through this check.
    e.Cancel = _UpdateProcess.IsWork
  End Sub

  Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    With _UpdateProcess
      .SelectMotherboard = SelectMotherboard
      .SystemId = SystemId
      .SystemPassword = SystemPassword
      .UserId = UserId
      .UserPassword = UserPassword
      .Server = Server
      ' PortName takes whatever text the combo shows, not a checked list entry.
      .PortName = cboPorts.Text
    End With
    ' The progress bar shares its spot with the port choice and the button.
    Label1.Visible = False
    cboPorts.Visible = False
    btnStart.Visible = False
    ' Nothing makes the hidden controls visible again; after completion the dialog closes instead.
    _UpdateProcess.Start()
  End Sub

  Private Sub _UpdateProcess_SearchPort(ByVal pPortName As String) Handles _UpdateProcess.SearchPort
    DisplayPort(pPortName)
  End Sub

  ''' <summary>呼叫Display百分比</summary>
  Private Sub _UpdateProcess_WorkPercent(ByVal pPercent As Int16) Handles _UpdateProcess.WorkPercent
    DisplayPercent(pPercent)
  End Sub

  ''' <summary> 發生工作</summary>
  Private Sub _UpdateProcess_Working() Handles _UpdateProcess.Working
    DisplayWorking()
  End Sub
  Private Sub _UpdateProcess_WorkComplite(ByVal ex As System.Exception) Handles _UpdateProcess.WorkComplite
    ' A Nothing exception means success, and the later empty-message test picks the congratulation
    ' box.
    If ex IsNot Nothing Then
      DisplayComplite(ex.Message)
    Else
      DisplayComplite(Nothing)
    End If
  End Sub

  Private Sub _UpdateProcess_WorkStatus(ByVal pMessage As String) Handles _UpdateProcess.WorkStatus
    DisplayStatus(pMessage)
  End Sub

  Private Sub DisplayPort(ByVal pPortName As String)
    Try
      ' BeginInvoke queues the call and returns without waiting; an exception while posting, such
      ' as when the window handle is gone, is swallowed and that update is dropped.
      Dim myDelegate As New Delegate_DisplayPort(AddressOf XDisplayPort)
      Me.BeginInvoke(myDelegate, New Object() {pPortName})
    Catch ex As Exception
    End Try
  End Sub
  Private Sub XDisplayPort(ByVal pPortName As String)
    Me.Text = "Pc Update for " & SelectMotherboard & " - " & pPortName
    My.Application.DoEvents()
  End Sub


  Private Sub DisplayPercent(ByVal pPercent As Int16)
    Try
      Dim myDelegate As New Delegate_DisplayPercent(AddressOf XDisplayPercent)
      Me.BeginInvoke(myDelegate, New Object() {pPercent})
    Catch ex As Exception
    End Try
  End Sub
  Private Sub XDisplayPercent(ByVal pPercent As Int16)
    ' The bar appears on the first percent report, in the space freed by btnStart_Click. A value
    ' outside its Minimum to Maximum range throws here, outside any Try.
    If Me.ProgressBar1.Visible = False Then Me.ProgressBar1.Visible = True
    Me.ProgressBar1.Value = pPercent
    My.Application.DoEvents()
  End Sub

  Private Sub DisplayWorking()
    Try
      Dim myDelegate As New Delegate_DisplayWorking(AddressOf XDisplayWorking)
      Me.BeginInvoke(myDelegate)
    Catch ex As Exception
    End Try
  End Sub
  Private Sub XDisplayWorking()
    Me.UseWaitCursor = True
    ' Working is raised on the form's thread, after the wait cursor is set.
    RaiseEvent Working()
    My.Application.DoEvents()
  End Sub

  Private Sub DisplayComplite(ByVal pMessage As String)
    Try
      Dim myDelegate As New Delegate_DisplayComplite(AddressOf XDisplayComplite)
      Me.BeginInvoke(myDelegate, New Object() {pMessage})
    Catch ex As Exception
    End Try

  End Sub
  Private Sub XDisplayComplite(ByVal pMessage As String)
    Try
      ' The first failing delete ends the cleanup, because the Catch skips the remaining deletes
      ' and the folder removal. The result message is still shown.
      Dim ParentPath As String = String.Format("{0}\{1}", My.Application.Info.DirectoryPath, My.Resources.TXT_Title)
      IO.File.Delete(String.Format("{0}\{1}", ParentPath, "SiRFFlashCL.exe"))
      IO.File.Delete(String.Format("{0}\{1}", ParentPath, "detect.bin"))
      IO.File.Delete(String.Format("{0}\{1}", ParentPath, "generic.bin"))
      IO.File.Delete(String.Format("{0}\{1}", ParentPath, "chiplist.txt"))
      IO.File.Delete(String.Format("{0}\{1}.bin", ParentPath, SelectMotherboard))
      System.IO.Directory.Delete(ParentPath, True)
    Catch ex As Exception
    End Try

    ' Nothing and "" both count as success.
    If String.IsNullOrEmpty(pMessage) Then
      MsgBox("恭喜! 已完成坐标更新!", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "")
    Else
      MsgBox(pMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "")
    End If
    ' Raised before Close, so listeners hear of completion even if closing is cancelled.
    RaiseEvent WorkComplite()
    Me.Close()
    My.Application.DoEvents()
  End Sub

  Private Sub DisplayStatus(ByVal pStatus As String)
    Try
      Dim myDelegate As New Delegate_DisplayStatus(AddressOf XDisplayStatus)
      Me.BeginInvoke(myDelegate, New Object() {pStatus})
    Catch ex As Exception
    End Try

  End Sub
  Private Sub XDisplayStatus(ByVal pStatus As String)
    Me.lbStatus.Text = pStatus
    My.Application.DoEvents()
  End Sub

#Region "Delegate"
  ''' <summary>
  ''' Each signature matches its X method, so BeginInvoke can pass the Object array as that method's
  ''' arguments.
  ''' </summary>
  Private Delegate Sub Delegate_DisplayPort(ByVal pPortName As String)
  Private Delegate Sub Delegate_DisplayPercent(ByVal pPercent As Int16)
  Private Delegate Sub Delegate_DisplayWorking()
  Private Delegate Sub Delegate_DisplayComplite(ByVal pMessage As String)
  Private Delegate Sub Delegate_DisplayStatus(ByVal pStatus As String)
#End Region
End Class
