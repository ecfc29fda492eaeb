<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MonitorTimer = New System.Windows.Forms.Timer(Me.components)
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.xRefreshData = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cboProcess = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.xCheckPoints = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListView1 = New LatentChecker.DBListView()
        Me.colWeapon = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPoints = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colEquipped = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.xHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsMenu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MonitorTimer
        '
        Me.MonitorTimer.Interval = 1000
        '
        'cmsMenu
        '
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.xRefreshData, Me.xCheckPoints, Me.xHelp})
        Me.cmsMenu.Name = "cmsMenu"
        Me.cmsMenu.Size = New System.Drawing.Size(163, 92)
        '
        'xRefreshData
        '
        Me.xRefreshData.Name = "xRefreshData"
        Me.xRefreshData.Size = New System.Drawing.Size(162, 22)
        Me.xRefreshData.Text = "Reload Weapons"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cboProcess)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(344, 34)
        Me.Panel1.TabIndex = 1
        '
        'cboProcess
        '
        Me.cboProcess.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProcess.FormattingEnabled = True
        Me.cboProcess.Location = New System.Drawing.Point(63, 7)
        Me.cboProcess.Name = "cboProcess"
        Me.cboProcess.Size = New System.Drawing.Size(269, 21)
        Me.cboProcess.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Process"
        '
        'xCheckPoints
        '
        Me.xCheckPoints.Name = "xCheckPoints"
        Me.xCheckPoints.Size = New System.Drawing.Size(162, 22)
        Me.xCheckPoints.Text = "Check Points"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colWeapon, Me.colPoints, Me.colEquipped})
        Me.ListView1.ContextMenuStrip = Me.cmsMenu
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(0, 34)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(344, 158)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'colWeapon
        '
        Me.colWeapon.Text = "Weapon"
        Me.colWeapon.Width = 163
        '
        'colPoints
        '
        Me.colPoints.Text = "Current WS Points"
        Me.colPoints.Width = 116
        '
        'colEquipped
        '
        Me.colEquipped.Text = "Equipped"
        '
        'xHelp
        '
        Me.xHelp.Name = "xHelp"
        Me.xHelp.Size = New System.Drawing.Size(162, 22)
        Me.xHelp.Text = "Help"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 192)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Latent Checker"
        Me.cmsMenu.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As DBListView
    Friend WithEvents colWeapon As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPoints As System.Windows.Forms.ColumnHeader
    Friend WithEvents MonitorTimer As System.Windows.Forms.Timer
    Friend WithEvents colEquipped As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents xRefreshData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cboProcess As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents xCheckPoints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents xHelp As System.Windows.Forms.ToolStripMenuItem

End Class
