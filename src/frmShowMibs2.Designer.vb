<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowMibs2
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
        Me.lblAdvice = New System.Windows.Forms.Label
        Me.lvwMibs = New System.Windows.Forms.ListView
        Me.cmsEnum = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'lblAdvice
        '
        Me.lblAdvice.BackColor = System.Drawing.SystemColors.Control
        Me.lblAdvice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAdvice.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdvice.Location = New System.Drawing.Point(332, 349)
        Me.lblAdvice.Name = "lblAdvice"
        Me.lblAdvice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAdvice.Size = New System.Drawing.Size(273, 17)
        Me.lblAdvice.TabIndex = 6
        Me.lblAdvice.Text = "Left Click in a row with Syntax of Enum to see options."
        '
        'lvwMibs
        '
        Me.lvwMibs.BackColor = System.Drawing.SystemColors.Window
        Me.lvwMibs.GridLines = True
        Me.lvwMibs.Location = New System.Drawing.Point(1, 1)
        Me.lvwMibs.Name = "lvwMibs"
        Me.lvwMibs.Size = New System.Drawing.Size(1109, 330)
        Me.lvwMibs.TabIndex = 8
        Me.lvwMibs.UseCompatibleStateImageBehavior = False
        '
        'cmsEnum
        '
        Me.cmsEnum.Name = "cmsEnum"
        Me.cmsEnum.Size = New System.Drawing.Size(61, 4)
        '
        'frmShowMibs2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1113, 392)
        Me.Controls.Add(Me.lvwMibs)
        Me.Controls.Add(Me.lblAdvice)
        Me.Name = "frmShowMibs2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MIB Display"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents lblAdvice As System.Windows.Forms.Label
    Friend WithEvents lvwMibs As System.Windows.Forms.ListView
    Friend WithEvents cmsEnum As System.Windows.Forms.ContextMenuStrip
End Class
