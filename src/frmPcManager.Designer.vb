<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPcManager
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbUserData = New System.Windows.Forms.GroupBox()
        Me.tbID = New System.Windows.Forms.TextBox()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.gbMatherboardData = New System.Windows.Forms.GroupBox()
        Me.gbGPSII = New System.Windows.Forms.GroupBox()
        Me.btnCH600 = New System.Windows.Forms.Button()
        Me.btnCH505 = New System.Windows.Forms.Button()
        Me.btnCH550 = New System.Windows.Forms.Button()
        Me.gbNormal = New System.Windows.Forms.GroupBox()
        Me.btnCH1010 = New System.Windows.Forms.Button()
        Me.btnCH950 = New System.Windows.Forms.Button()
        Me.btnCH925 = New System.Windows.Forms.Button()
        Me.btnCH940 = New System.Windows.Forms.Button()
        Me.btnCH900 = New System.Windows.Forms.Button()
        Me.btnCH920 = New System.Windows.Forms.Button()
        Me.btnCH1000 = New System.Windows.Forms.Button()
        Me.gbGPSIII = New System.Windows.Forms.GroupBox()
        Me.btnCH885 = New System.Windows.Forms.Button()
        Me.btnCH880 = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.panelNews = New System.Windows.Forms.Panel()
        Me.gbNews = New System.Windows.Forms.GroupBox()
        Me.gbUserData.SuspendLayout()
        Me.gbMatherboardData.SuspendLayout()
        Me.gbGPSII.SuspendLayout()
        Me.gbNormal.SuspendLayout()
        Me.gbGPSIII.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelNews.SuspendLayout()
        Me.gbNews.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbUserData
        '
        Me.gbUserData.Controls.Add(Me.tbID)
        Me.gbUserData.Controls.Add(Me.tbPassword)
        Me.gbUserData.Controls.Add(Me.Label2)
        Me.gbUserData.Controls.Add(Me.Label1)
        Me.gbUserData.Controls.Add(Me.btnLogin)
        Me.gbUserData.Location = New System.Drawing.Point(12, 245)
        Me.gbUserData.Name = "gbUserData"
        Me.gbUserData.Size = New System.Drawing.Size(304, 83)
        Me.gbUserData.TabIndex = 0
        Me.gbUserData.TabStop = False
        Me.gbUserData.Text = "請輸入會員帳號及密碼"
        '
        'tbID
        '
        Me.tbID.Location = New System.Drawing.Point(54, 22)
        Me.tbID.Name = "tbID"
        Me.tbID.Size = New System.Drawing.Size(120, 22)
        Me.tbID.TabIndex = 1
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(54, 50)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(120, 22)
        Me.tbPassword.TabIndex = 2
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "密碼"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "帳號"
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(180, 21)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(107, 52)
        Me.btnLogin.TabIndex = 0
        Me.btnLogin.Text = "開始"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'gbMatherboardData
        '
        Me.gbMatherboardData.Controls.Add(Me.gbGPSII)
        Me.gbMatherboardData.Controls.Add(Me.gbNormal)
        Me.gbMatherboardData.Controls.Add(Me.gbGPSIII)
        Me.gbMatherboardData.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbMatherboardData.Location = New System.Drawing.Point(322, 12)
        Me.gbMatherboardData.Name = "gbMatherboardData"
        Me.gbMatherboardData.Size = New System.Drawing.Size(334, 316)
        Me.gbMatherboardData.TabIndex = 1
        Me.gbMatherboardData.TabStop = False
        Me.gbMatherboardData.Text = "SelectModel"
        Me.gbMatherboardData.Visible = False
        '
        'gbGPSII
        '
        Me.gbGPSII.Controls.Add(Me.btnCH600)
        Me.gbGPSII.Controls.Add(Me.btnCH505)
        Me.gbGPSII.Controls.Add(Me.btnCH550)
        Me.gbGPSII.Location = New System.Drawing.Point(12, 21)
        Me.gbGPSII.Name = "gbGPSII"
        Me.gbGPSII.Size = New System.Drawing.Size(100, 124)
        Me.gbGPSII.TabIndex = 3
        Me.gbGPSII.TabStop = False
        Me.gbGPSII.Text = "GPS II"
        '
        'btnCH600
        '
        Me.btnCH600.Location = New System.Drawing.Point(10, 84)
        Me.btnCH600.Name = "btnCH600"
        Me.btnCH600.Size = New System.Drawing.Size(81, 29)
        Me.btnCH600.TabIndex = 3
        Me.btnCH600.Tag = "600"
        Me.btnCH600.Text = "600"
        Me.btnCH600.UseVisualStyleBackColor = True
        '
        'btnCH505
        '
        Me.btnCH505.Location = New System.Drawing.Point(10, 20)
        Me.btnCH505.Name = "btnCH505"
        Me.btnCH505.Size = New System.Drawing.Size(81, 29)
        Me.btnCH505.TabIndex = 1
        Me.btnCH505.Tag = "505"
        Me.btnCH505.Text = "505"
        Me.btnCH505.UseVisualStyleBackColor = True
        '
        'btnCH550
        '
        Me.btnCH550.Location = New System.Drawing.Point(10, 52)
        Me.btnCH550.Name = "btnCH550"
        Me.btnCH550.Size = New System.Drawing.Size(81, 29)
        Me.btnCH550.TabIndex = 2
        Me.btnCH550.Tag = "550"
        Me.btnCH550.Text = "550"
        Me.btnCH550.UseVisualStyleBackColor = True
        '
        'gbNormal
        '
        Me.gbNormal.Controls.Add(Me.btnCH1010)
        Me.gbNormal.Controls.Add(Me.btnCH950)
        Me.gbNormal.Controls.Add(Me.btnCH925)
        Me.gbNormal.Controls.Add(Me.btnCH940)
        Me.gbNormal.Controls.Add(Me.btnCH900)
        Me.gbNormal.Controls.Add(Me.btnCH920)
        Me.gbNormal.Controls.Add(Me.btnCH1000)
        Me.gbNormal.Location = New System.Drawing.Point(224, 21)
        Me.gbNormal.Name = "gbNormal"
        Me.gbNormal.Size = New System.Drawing.Size(100, 252)
        Me.gbNormal.TabIndex = 3
        Me.gbNormal.TabStop = False
        Me.gbNormal.Text = "Normal"
        '
        'btnCH1010
        '
        Me.btnCH1010.Location = New System.Drawing.Point(10, 212)
        Me.btnCH1010.Name = "btnCH1010"
        Me.btnCH1010.Size = New System.Drawing.Size(81, 29)
        Me.btnCH1010.TabIndex = 11
        Me.btnCH1010.Tag = "1010"
        Me.btnCH1010.Text = "1010"
        Me.btnCH1010.UseVisualStyleBackColor = True
        '
        'btnCH950
        '
        Me.btnCH950.Location = New System.Drawing.Point(10, 148)
        Me.btnCH950.Name = "btnCH950"
        Me.btnCH950.Size = New System.Drawing.Size(81, 29)
        Me.btnCH950.TabIndex = 10
        Me.btnCH950.Tag = "950"
        Me.btnCH950.Text = "950"
        Me.btnCH950.UseVisualStyleBackColor = True
        '
        'btnCH925
        '
        Me.btnCH925.Location = New System.Drawing.Point(10, 84)
        Me.btnCH925.Name = "btnCH925"
        Me.btnCH925.Size = New System.Drawing.Size(81, 29)
        Me.btnCH925.TabIndex = 8
        Me.btnCH925.Tag = "925"
        Me.btnCH925.Text = "925AB"
        Me.btnCH925.UseVisualStyleBackColor = True
        '
        'btnCH940
        '
        Me.btnCH940.Location = New System.Drawing.Point(10, 116)
        Me.btnCH940.Name = "btnCH940"
        Me.btnCH940.Size = New System.Drawing.Size(81, 29)
        Me.btnCH940.TabIndex = 9
        Me.btnCH940.Tag = "940"
        Me.btnCH940.Text = "940"
        Me.btnCH940.UseVisualStyleBackColor = True
        '
        'btnCH900
        '
        Me.btnCH900.Location = New System.Drawing.Point(10, 20)
        Me.btnCH900.Name = "btnCH900"
        Me.btnCH900.Size = New System.Drawing.Size(81, 29)
        Me.btnCH900.TabIndex = 6
        Me.btnCH900.Tag = "900"
        Me.btnCH900.Text = "900"
        Me.btnCH900.UseVisualStyleBackColor = True
        '
        'btnCH920
        '
        Me.btnCH920.Location = New System.Drawing.Point(10, 52)
        Me.btnCH920.Name = "btnCH920"
        Me.btnCH920.Size = New System.Drawing.Size(81, 29)
        Me.btnCH920.TabIndex = 7
        Me.btnCH920.Tag = "920"
        Me.btnCH920.Text = "920"
        Me.btnCH920.UseVisualStyleBackColor = True
        '
        'btnCH1000
        '
        Me.btnCH1000.Location = New System.Drawing.Point(10, 180)
        Me.btnCH1000.Name = "btnCH1000"
        Me.btnCH1000.Size = New System.Drawing.Size(81, 29)
        Me.btnCH1000.TabIndex = 1
        Me.btnCH1000.Tag = "1000"
        Me.btnCH1000.Text = "1000"
        Me.btnCH1000.UseVisualStyleBackColor = True
        '
        'gbGPSIII
        '
        Me.gbGPSIII.Controls.Add(Me.btnCH885)
        Me.gbGPSIII.Controls.Add(Me.btnCH880)
        Me.gbGPSIII.Location = New System.Drawing.Point(118, 21)
        Me.gbGPSIII.Name = "gbGPSIII"
        Me.gbGPSIII.Size = New System.Drawing.Size(100, 124)
        Me.gbGPSIII.TabIndex = 2
        Me.gbGPSIII.TabStop = False
        Me.gbGPSIII.Text = "GPS III"
        '
        'btnCH885
        '
        Me.btnCH885.Location = New System.Drawing.Point(10, 52)
        Me.btnCH885.Name = "btnCH885"
        Me.btnCH885.Size = New System.Drawing.Size(81, 29)
        Me.btnCH885.TabIndex = 5
        Me.btnCH885.Tag = "885"
        Me.btnCH885.Text = "885"
        Me.btnCH885.UseVisualStyleBackColor = True
        '
        'btnCH880
        '
        Me.btnCH880.Location = New System.Drawing.Point(10, 20)
        Me.btnCH880.Name = "btnCH880"
        Me.btnCH880.Size = New System.Drawing.Size(81, 29)
        Me.btnCH880.TabIndex = 4
        Me.btnCH880.Tag = "880"
        Me.btnCH880.Text = "880"
        Me.btnCH880.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 336)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(667, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssStatus
        '
        Me.tssStatus.Name = "tssStatus"
        Me.tssStatus.Size = New System.Drawing.Size(38, 17)
        Me.tssStatus.Text = "Status"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Pcmanager_JY
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(304, 227)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(318, 281)
        Me.WebBrowser1.TabIndex = 30
        Me.WebBrowser1.TabStop = False
        '
        'panelNews
        '
        Me.panelNews.BackColor = System.Drawing.Color.White
        Me.panelNews.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panelNews.Controls.Add(Me.WebBrowser1)
        Me.panelNews.Location = New System.Drawing.Point(6, 20)
        Me.panelNews.Name = "panelNews"
        Me.panelNews.Size = New System.Drawing.Size(322, 285)
        Me.panelNews.TabIndex = 31
        '
        'gbNews
        '
        Me.gbNews.Controls.Add(Me.panelNews)
        Me.gbNews.Location = New System.Drawing.Point(322, 12)
        Me.gbNews.Name = "gbNews"
        Me.gbNews.Size = New System.Drawing.Size(334, 316)
        Me.gbNews.TabIndex = 4
        Me.gbNews.TabStop = False
        Me.gbNews.Text = "最新消息"
        '
        'frmPcManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(667, 358)
        Me.Controls.Add(Me.gbNews)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.gbMatherboardData)
        Me.Controls.Add(Me.gbUserData)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPcManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.gbUserData.ResumeLayout(False)
        Me.gbUserData.PerformLayout()
        Me.gbMatherboardData.ResumeLayout(False)
        Me.gbGPSII.ResumeLayout(False)
        Me.gbNormal.ResumeLayout(False)
        Me.gbGPSIII.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelNews.ResumeLayout(False)
        Me.gbNews.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbUserData As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents tbID As System.Windows.Forms.TextBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents gbMatherboardData As System.Windows.Forms.GroupBox
    Friend WithEvents btnCH920 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnCH1000 As System.Windows.Forms.Button
    Friend WithEvents gbNormal As System.Windows.Forms.GroupBox
    Friend WithEvents gbGPSIII As System.Windows.Forms.GroupBox
    Friend WithEvents gbGPSII As System.Windows.Forms.GroupBox
    Friend WithEvents btnCH600 As System.Windows.Forms.Button
    Friend WithEvents btnCH505 As System.Windows.Forms.Button
    Friend WithEvents btnCH550 As System.Windows.Forms.Button
    Friend WithEvents btnCH900 As System.Windows.Forms.Button
    Friend WithEvents btnCH885 As System.Windows.Forms.Button
    Friend WithEvents btnCH880 As System.Windows.Forms.Button
    Friend WithEvents btnCH1010 As System.Windows.Forms.Button
    Friend WithEvents btnCH950 As System.Windows.Forms.Button
    Friend WithEvents btnCH925 As System.Windows.Forms.Button
    Friend WithEvents btnCH940 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents panelNews As System.Windows.Forms.Panel
    Friend WithEvents gbNews As System.Windows.Forms.GroupBox

End Class
