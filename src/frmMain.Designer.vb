<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnShowCP1 = New System.Windows.Forms.Button
        Me.btnShowCP2 = New System.Windows.Forms.Button
        Me.btnShowCP3 = New System.Windows.Forms.Button
        Me.btnShowCP4 = New System.Windows.Forms.Button
        Me.btnShowCP5 = New System.Windows.Forms.Button
        Me.btnShowCP6 = New System.Windows.Forms.Button
        Me.btnShowCP10 = New System.Windows.Forms.Button
        Me.btnShowCP9 = New System.Windows.Forms.Button
        Me.btnShowCP8 = New System.Windows.Forms.Button
        Me.btnShowCP7 = New System.Windows.Forms.Button
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuSetUp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStats = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStatsShow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStatsReset = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label0 = New System.Windows.Forms.Label
        Me.FixedLabel9 = New System.Windows.Forms.Label
        Me.FixedLabel8 = New System.Windows.Forms.Label
        Me.FixedLabel7 = New System.Windows.Forms.Label
        Me.FixedLabel6 = New System.Windows.Forms.Label
        Me.FixedLabel5 = New System.Windows.Forms.Label
        Me.FixedLabel4 = New System.Windows.Forms.Label
        Me.FixedLabel3 = New System.Windows.Forms.Label
        Me.FixedLabel2 = New System.Windows.Forms.Label
        Me.FixedLabel1 = New System.Windows.Forms.Label
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnShowCP1
        '
        Me.btnShowCP1.Location = New System.Drawing.Point(12, 37)
        Me.btnShowCP1.Name = "btnShowCP1"
        Me.btnShowCP1.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP1.TabIndex = 8
        Me.btnShowCP1.Text = "Show CP1"
        Me.btnShowCP1.UseVisualStyleBackColor = True
        '
        'btnShowCP2
        '
        Me.btnShowCP2.Location = New System.Drawing.Point(96, 37)
        Me.btnShowCP2.Name = "btnShowCP2"
        Me.btnShowCP2.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP2.TabIndex = 9
        Me.btnShowCP2.Text = "Show CP2"
        Me.btnShowCP2.UseVisualStyleBackColor = True
        '
        'btnShowCP3
        '
        Me.btnShowCP3.Location = New System.Drawing.Point(184, 37)
        Me.btnShowCP3.Name = "btnShowCP3"
        Me.btnShowCP3.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP3.TabIndex = 10
        Me.btnShowCP3.Text = "Show CP3"
        Me.btnShowCP3.UseVisualStyleBackColor = True
        '
        'btnShowCP4
        '
        Me.btnShowCP4.Location = New System.Drawing.Point(271, 37)
        Me.btnShowCP4.Name = "btnShowCP4"
        Me.btnShowCP4.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP4.TabIndex = 11
        Me.btnShowCP4.Text = "Show CP4"
        Me.btnShowCP4.UseVisualStyleBackColor = True
        '
        'btnShowCP5
        '
        Me.btnShowCP5.Location = New System.Drawing.Point(355, 37)
        Me.btnShowCP5.Name = "btnShowCP5"
        Me.btnShowCP5.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP5.TabIndex = 12
        Me.btnShowCP5.Text = "Show CP5"
        Me.btnShowCP5.UseVisualStyleBackColor = True
        '
        'btnShowCP6
        '
        Me.btnShowCP6.Location = New System.Drawing.Point(12, 68)
        Me.btnShowCP6.Name = "btnShowCP6"
        Me.btnShowCP6.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP6.TabIndex = 13
        Me.btnShowCP6.Text = "Show CP6"
        Me.btnShowCP6.UseVisualStyleBackColor = True
        '
        'btnShowCP10
        '
        Me.btnShowCP10.Location = New System.Drawing.Point(355, 70)
        Me.btnShowCP10.Name = "btnShowCP10"
        Me.btnShowCP10.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP10.TabIndex = 14
        Me.btnShowCP10.Text = "Show CP10"
        Me.btnShowCP10.UseCompatibleTextRendering = True
        Me.btnShowCP10.UseVisualStyleBackColor = True
        '
        'btnShowCP9
        '
        Me.btnShowCP9.Location = New System.Drawing.Point(271, 70)
        Me.btnShowCP9.Name = "btnShowCP9"
        Me.btnShowCP9.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP9.TabIndex = 15
        Me.btnShowCP9.Text = "Show CP9"
        Me.btnShowCP9.UseVisualStyleBackColor = True
        '
        'btnShowCP8
        '
        Me.btnShowCP8.Location = New System.Drawing.Point(184, 70)
        Me.btnShowCP8.Name = "btnShowCP8"
        Me.btnShowCP8.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP8.TabIndex = 16
        Me.btnShowCP8.Text = "Show CP8"
        Me.btnShowCP8.UseVisualStyleBackColor = True
        '
        'btnShowCP7
        '
        Me.btnShowCP7.Location = New System.Drawing.Point(96, 68)
        Me.btnShowCP7.Name = "btnShowCP7"
        Me.btnShowCP7.Size = New System.Drawing.Size(74, 27)
        Me.btnShowCP7.TabIndex = 17
        Me.btnShowCP7.Text = "Show CP7"
        Me.btnShowCP7.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetUp, Me.mnuStats, Me.mnuAbout})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(441, 24)
        Me.MenuStrip1.TabIndex = 18
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuSetUp
        '
        Me.mnuSetUp.Name = "mnuSetUp"
        Me.mnuSetUp.Size = New System.Drawing.Size(53, 20)
        Me.mnuSetUp.Text = "Set Up"
        '
        'mnuStats
        '
        Me.mnuStats.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStatsShow, Me.mnuStatsReset})
        Me.mnuStats.Name = "mnuStats"
        Me.mnuStats.Size = New System.Drawing.Size(44, 20)
        Me.mnuStats.Text = "Stats"
        '
        'mnuStatsShow
        '
        Me.mnuStatsShow.Name = "mnuStatsShow"
        Me.mnuStatsShow.Size = New System.Drawing.Size(103, 22)
        Me.mnuStatsShow.Text = "Show"
        '
        'mnuStatsReset
        '
        Me.mnuStatsReset.Name = "mnuStatsReset"
        Me.mnuStatsReset.Size = New System.Drawing.Size(103, 22)
        Me.mnuStatsReset.Text = "Reset"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(52, 20)
        Me.mnuAbout.Text = "About"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(325, 147)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(325, 171)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Label2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(325, 195)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Label3"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(325, 218)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Label4"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(325, 240)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Label5"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(116, 147)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Label6"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(116, 171)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Label7"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(116, 195)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Label8"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(116, 218)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 27
        Me.Label9.Text = "Label9"
        '
        'Label0
        '
        Me.Label0.AutoSize = True
        Me.Label0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label0.Location = New System.Drawing.Point(155, 124)
        Me.Label0.Name = "Label0"
        Me.Label0.Size = New System.Drawing.Size(125, 13)
        Me.Label0.TabIndex = 28
        Me.Label0.Text = "Statistics for Panel 1"
        '
        'FixedLabel9
        '
        Me.FixedLabel9.AutoSize = True
        Me.FixedLabel9.Location = New System.Drawing.Point(67, 218)
        Me.FixedLabel9.Name = "FixedLabel9"
        Me.FixedLabel9.Size = New System.Drawing.Size(43, 13)
        Me.FixedLabel9.TabIndex = 32
        Me.FixedLabel9.Text = "Failures"
        '
        'FixedLabel8
        '
        Me.FixedLabel8.AutoSize = True
        Me.FixedLabel8.Location = New System.Drawing.Point(52, 195)
        Me.FixedLabel8.Name = "FixedLabel8"
        Me.FixedLabel8.Size = New System.Drawing.Size(58, 13)
        Me.FixedLabel8.TabIndex = 31
        Me.FixedLabel8.Text = "Operations"
        '
        'FixedLabel7
        '
        Me.FixedLabel7.AutoSize = True
        Me.FixedLabel7.Location = New System.Drawing.Point(15, 171)
        Me.FixedLabel7.Name = "FixedLabel7"
        Me.FixedLabel7.Size = New System.Drawing.Size(95, 13)
        Me.FixedLabel7.TabIndex = 30
        Me.FixedLabel7.Text = "Packets Received"
        '
        'FixedLabel6
        '
        Me.FixedLabel6.AutoSize = True
        Me.FixedLabel6.Location = New System.Drawing.Point(39, 147)
        Me.FixedLabel6.Name = "FixedLabel6"
        Me.FixedLabel6.Size = New System.Drawing.Size(71, 13)
        Me.FixedLabel6.TabIndex = 29
        Me.FixedLabel6.Text = "Packets Sent"
        '
        'FixedLabel5
        '
        Me.FixedLabel5.AutoSize = True
        Me.FixedLabel5.Location = New System.Drawing.Point(265, 240)
        Me.FixedLabel5.Name = "FixedLabel5"
        Me.FixedLabel5.Size = New System.Drawing.Size(52, 13)
        Me.FixedLabel5.TabIndex = 37
        Me.FixedLabel5.Text = "Gen Error"
        '
        'FixedLabel4
        '
        Me.FixedLabel4.AutoSize = True
        Me.FixedLabel4.Location = New System.Drawing.Point(260, 218)
        Me.FixedLabel4.Name = "FixedLabel4"
        Me.FixedLabel4.Size = New System.Drawing.Size(57, 13)
        Me.FixedLabel4.TabIndex = 36
        Me.FixedLabel4.Text = "Read Only"
        '
        'FixedLabel3
        '
        Me.FixedLabel3.AutoSize = True
        Me.FixedLabel3.Location = New System.Drawing.Point(261, 195)
        Me.FixedLabel3.Name = "FixedLabel3"
        Me.FixedLabel3.Size = New System.Drawing.Size(56, 13)
        Me.FixedLabel3.TabIndex = 35
        Me.FixedLabel3.Text = "Bad Value"
        '
        'FixedLabel2
        '
        Me.FixedLabel2.AutoSize = True
        Me.FixedLabel2.Location = New System.Drawing.Point(237, 171)
        Me.FixedLabel2.Name = "FixedLabel2"
        Me.FixedLabel2.Size = New System.Drawing.Size(80, 13)
        Me.FixedLabel2.TabIndex = 34
        Me.FixedLabel2.Text = "No Such Name"
        '
        'FixedLabel1
        '
        Me.FixedLabel1.AutoSize = True
        Me.FixedLabel1.Location = New System.Drawing.Point(274, 147)
        Me.FixedLabel1.Name = "FixedLabel1"
        Me.FixedLabel1.Size = New System.Drawing.Size(43, 13)
        Me.FixedLabel1.TabIndex = 33
        Me.FixedLabel1.Text = "Too big"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(441, 272)
        Me.Controls.Add(Me.FixedLabel5)
        Me.Controls.Add(Me.FixedLabel4)
        Me.Controls.Add(Me.FixedLabel3)
        Me.Controls.Add(Me.FixedLabel2)
        Me.Controls.Add(Me.FixedLabel1)
        Me.Controls.Add(Me.FixedLabel9)
        Me.Controls.Add(Me.FixedLabel8)
        Me.Controls.Add(Me.FixedLabel7)
        Me.Controls.Add(Me.FixedLabel6)
        Me.Controls.Add(Me.Label0)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnShowCP7)
        Me.Controls.Add(Me.btnShowCP8)
        Me.Controls.Add(Me.btnShowCP9)
        Me.Controls.Add(Me.btnShowCP10)
        Me.Controls.Add(Me.btnShowCP6)
        Me.Controls.Add(Me.btnShowCP5)
        Me.Controls.Add(Me.btnShowCP4)
        Me.Controls.Add(Me.btnShowCP3)
        Me.Controls.Add(Me.btnShowCP2)
        Me.Controls.Add(Me.btnShowCP1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SNMP Control Panels"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnShowCP1 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP2 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP3 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP4 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP5 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP6 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP10 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP9 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP8 As System.Windows.Forms.Button
    Friend WithEvents btnShowCP7 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSetUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label0 As System.Windows.Forms.Label
    Friend WithEvents mnuStats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixedLabel9 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel8 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel7 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel6 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel5 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel4 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel3 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel2 As System.Windows.Forms.Label
    Friend WithEvents FixedLabel1 As System.Windows.Forms.Label
    Friend WithEvents mnuStatsShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStatsReset As System.Windows.Forms.ToolStripMenuItem
End Class
