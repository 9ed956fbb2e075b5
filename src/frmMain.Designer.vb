<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.tmrSystem = New System.Windows.Forms.Timer(Me.components)
        Me.txtEventSystem = New System.Windows.Forms.TextBox()
        Me.chkDispOption = New System.Windows.Forms.CheckBox()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.lblTitle01 = New System.Windows.Forms.Label()
        Me.txtCheckJobInterval = New System.Windows.Forms.TextBox()
        Me.pnlOPE = New System.Windows.Forms.Panel()
        Me.btnShutdown = New System.Windows.Forms.Button()
        Me.btnTaskSched = New System.Windows.Forms.Button()
        Me.btnCMDPrompt = New System.Windows.Forms.Button()
        Me.btnReboot = New System.Windows.Forms.Button()
        Me.btnStartupPath = New System.Windows.Forms.Button()
        Me.btnExplorer = New System.Windows.Forms.Button()
        Me.tmrWait2Enable = New System.Windows.Forms.Timer(Me.components)
        Me.chkPermitOpe = New System.Windows.Forms.CheckBox()
        Me.txtDISP = New System.Windows.Forms.TextBox()
        Me.pnlOPE.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.Color.Gray
        Me.ListBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(0, 78)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(384, 196)
        Me.ListBox1.TabIndex = 22
        '
        'tmrSystem
        '
        '
        'txtEventSystem
        '
        Me.txtEventSystem.Location = New System.Drawing.Point(-2, 259)
        Me.txtEventSystem.Name = "txtEventSystem"
        Me.txtEventSystem.Size = New System.Drawing.Size(17, 19)
        Me.txtEventSystem.TabIndex = 20
        Me.txtEventSystem.Visible = False
        '
        'chkDispOption
        '
        Me.chkDispOption.AutoSize = True
        Me.chkDispOption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDispOption.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDispOption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.chkDispOption.Location = New System.Drawing.Point(277, 4)
        Me.chkDispOption.Name = "chkDispOption"
        Me.chkDispOption.Size = New System.Drawing.Size(53, 17)
        Me.chkDispOption.TabIndex = 1
        Me.chkDispOption.Text = "表示"
        Me.chkDispOption.UseVisualStyleBackColor = True
        '
        'btnSetting
        '
        Me.btnSetting.ForeColor = System.Drawing.Color.White
        Me.btnSetting.Location = New System.Drawing.Point(331, 1)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(51, 23)
        Me.btnSetting.TabIndex = 3
        Me.btnSetting.Text = "設定"
        Me.btnSetting.UseVisualStyleBackColor = False
        '
        'lblTitle01
        '
        Me.lblTitle01.AutoSize = True
        Me.lblTitle01.ForeColor = System.Drawing.Color.White
        Me.lblTitle01.Location = New System.Drawing.Point(216, 279)
        Me.lblTitle01.Name = "lblTitle01"
        Me.lblTitle01.Size = New System.Drawing.Size(134, 12)
        Me.lblTitle01.TabIndex = 5
        Me.lblTitle01.Text = "ジョブヘルスチェック間隔(秒)"
        '
        'txtCheckJobInterval
        '
        Me.txtCheckJobInterval.Location = New System.Drawing.Point(352, 275)
        Me.txtCheckJobInterval.Name = "txtCheckJobInterval"
        Me.txtCheckJobInterval.Size = New System.Drawing.Size(29, 19)
        Me.txtCheckJobInterval.TabIndex = 4
        Me.txtCheckJobInterval.Text = "30"
        '
        'pnlOPE
        '
        Me.pnlOPE.BackColor = System.Drawing.Color.Gray
        Me.pnlOPE.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOPE.Controls.Add(Me.btnShutdown)
        Me.pnlOPE.Controls.Add(Me.btnTaskSched)
        Me.pnlOPE.Controls.Add(Me.btnCMDPrompt)
        Me.pnlOPE.Controls.Add(Me.btnReboot)
        Me.pnlOPE.Controls.Add(Me.btnStartupPath)
        Me.pnlOPE.Controls.Add(Me.btnExplorer)
        Me.pnlOPE.Location = New System.Drawing.Point(0, 24)
        Me.pnlOPE.Name = "pnlOPE"
        Me.pnlOPE.Size = New System.Drawing.Size(384, 53)
        Me.pnlOPE.TabIndex = 21
        '
        'btnShutdown
        '
        Me.btnShutdown.BackColor = System.Drawing.Color.Red
        Me.btnShutdown.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShutdown.ForeColor = System.Drawing.Color.White
        Me.btnShutdown.Location = New System.Drawing.Point(252, 23)
        Me.btnShutdown.Name = "btnShutdown"
        Me.btnShutdown.Size = New System.Drawing.Size(126, 22)
        Me.btnShutdown.TabIndex = 16
        Me.btnShutdown.Text = "Shutdown"
        Me.btnShutdown.UseVisualStyleBackColor = False
        '
        'btnTaskSched
        '
        Me.btnTaskSched.BackColor = System.Drawing.Color.Blue
        Me.btnTaskSched.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTaskSched.ForeColor = System.Drawing.Color.White
        Me.btnTaskSched.Location = New System.Drawing.Point(126, 23)
        Me.btnTaskSched.Name = "btnTaskSched"
        Me.btnTaskSched.Size = New System.Drawing.Size(126, 22)
        Me.btnTaskSched.TabIndex = 14
        Me.btnTaskSched.Text = "Task Scheduler"
        Me.btnTaskSched.UseVisualStyleBackColor = False
        '
        'btnCMDPrompt
        '
        Me.btnCMDPrompt.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnCMDPrompt.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCMDPrompt.ForeColor = System.Drawing.Color.White
        Me.btnCMDPrompt.Location = New System.Drawing.Point(0, 23)
        Me.btnCMDPrompt.Name = "btnCMDPrompt"
        Me.btnCMDPrompt.Size = New System.Drawing.Size(126, 22)
        Me.btnCMDPrompt.TabIndex = 12
        Me.btnCMDPrompt.Text = "CMD Prompt"
        Me.btnCMDPrompt.UseVisualStyleBackColor = False
        '
        'btnReboot
        '
        Me.btnReboot.BackColor = System.Drawing.Color.Red
        Me.btnReboot.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReboot.ForeColor = System.Drawing.Color.White
        Me.btnReboot.Location = New System.Drawing.Point(252, 1)
        Me.btnReboot.Name = "btnReboot"
        Me.btnReboot.Size = New System.Drawing.Size(126, 22)
        Me.btnReboot.TabIndex = 15
        Me.btnReboot.Text = "Reboot"
        Me.btnReboot.UseVisualStyleBackColor = False
        '
        'btnStartupPath
        '
        Me.btnStartupPath.BackColor = System.Drawing.Color.Blue
        Me.btnStartupPath.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStartupPath.ForeColor = System.Drawing.Color.White
        Me.btnStartupPath.Location = New System.Drawing.Point(126, 1)
        Me.btnStartupPath.Name = "btnStartupPath"
        Me.btnStartupPath.Size = New System.Drawing.Size(126, 22)
        Me.btnStartupPath.TabIndex = 13
        Me.btnStartupPath.Text = "Startup Path"
        Me.btnStartupPath.UseVisualStyleBackColor = False
        '
        'btnExplorer
        '
        Me.btnExplorer.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnExplorer.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExplorer.ForeColor = System.Drawing.Color.White
        Me.btnExplorer.Location = New System.Drawing.Point(0, 1)
        Me.btnExplorer.Name = "btnExplorer"
        Me.btnExplorer.Size = New System.Drawing.Size(126, 22)
        Me.btnExplorer.TabIndex = 11
        Me.btnExplorer.Text = "Explorer C:"
        Me.btnExplorer.UseVisualStyleBackColor = False
        '
        'tmrWait2Enable
        '
        '
        'chkPermitOpe
        '
        Me.chkPermitOpe.AutoSize = True
        Me.chkPermitOpe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkPermitOpe.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPermitOpe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.chkPermitOpe.Location = New System.Drawing.Point(6, 275)
        Me.chkPermitOpe.Name = "chkPermitOpe"
        Me.chkPermitOpe.Size = New System.Drawing.Size(53, 17)
        Me.chkPermitOpe.TabIndex = 2
        Me.chkPermitOpe.Text = "操作"
        Me.chkPermitOpe.UseVisualStyleBackColor = True
        '
        'txtDISP
        '
        Me.txtDISP.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDISP.Location = New System.Drawing.Point(3, 3)
        Me.txtDISP.Name = "txtDISP"
        Me.txtDISP.Size = New System.Drawing.Size(261, 20)
        Me.txtDISP.TabIndex = 0
        Me.txtDISP.Text = "12345678901234567890"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(384, 296)
        Me.Controls.Add(Me.txtDISP)
        Me.Controls.Add(Me.chkPermitOpe)
        Me.Controls.Add(Me.pnlOPE)
        Me.Controls.Add(Me.txtCheckJobInterval)
        Me.Controls.Add(Me.lblTitle01)
        Me.Controls.Add(Me.btnSetting)
        Me.Controls.Add(Me.chkDispOption)
        Me.Controls.Add(Me.txtEventSystem)
        Me.Controls.Add(Me.ListBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Launcher"
        Me.pnlOPE.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents tmrSystem As System.Windows.Forms.Timer
    Friend WithEvents txtEventSystem As System.Windows.Forms.TextBox
    Friend WithEvents chkDispOption As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetting As System.Windows.Forms.Button
    Friend WithEvents lblTitle01 As System.Windows.Forms.Label
    Friend WithEvents txtCheckJobInterval As System.Windows.Forms.TextBox
    Friend WithEvents pnlOPE As System.Windows.Forms.Panel
    Friend WithEvents btnStartupPath As System.Windows.Forms.Button
    Friend WithEvents btnExplorer As System.Windows.Forms.Button
    Friend WithEvents btnShutdown As System.Windows.Forms.Button
    Friend WithEvents btnTaskSched As System.Windows.Forms.Button
    Friend WithEvents btnCMDPrompt As System.Windows.Forms.Button
    Friend WithEvents btnReboot As System.Windows.Forms.Button
    Friend WithEvents tmrWait2Enable As System.Windows.Forms.Timer
    Friend WithEvents chkPermitOpe As System.Windows.Forms.CheckBox
    Friend WithEvents txtDISP As System.Windows.Forms.TextBox

End Class
