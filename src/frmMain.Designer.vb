<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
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
        Me.objList = New System.Windows.Forms.DataGridView
        Me.objTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.objMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuShow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.objServerList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AutoDetectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisableProxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.btnSave = New System.Windows.Forms.Button
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmServer = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmPort = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.objList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.objMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'objList
        '
        Me.objList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.objList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Description, Me.clmServer, Me.clmPort})
        Me.objList.Location = New System.Drawing.Point(12, 12)
        Me.objList.Name = "objList"
        Me.objList.Size = New System.Drawing.Size(320, 242)
        Me.objList.TabIndex = 0
        '
        'objTray
        '
        Me.objTray.ContextMenuStrip = Me.objMenu
        Me.objTray.Icon = CType(resources.GetObject("objTray.Icon"), System.Drawing.Icon)
        Me.objTray.Visible = True
        '
        'objMenu
        '
        Me.objMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShow, Me.mnuSelect, Me.ToolStripSeparator1, Me.AutoDetectToolStripMenuItem, Me.DisableProxyToolStripMenuItem, Me.mnuExit})
        Me.objMenu.Name = "objMenu"
        Me.objMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.objMenu.ShowImageMargin = False
        Me.objMenu.Size = New System.Drawing.Size(137, 120)
        '
        'mnuShow
        '
        Me.mnuShow.Name = "mnuShow"
        Me.mnuShow.Size = New System.Drawing.Size(136, 22)
        Me.mnuShow.Text = "Show Proxy List"
        '
        'mnuSelect
        '
        Me.mnuSelect.DropDown = Me.objServerList
        Me.mnuSelect.Name = "mnuSelect"
        Me.mnuSelect.Size = New System.Drawing.Size(136, 22)
        Me.mnuSelect.Text = "Select Proxy"
        '
        'objServerList
        '
        Me.objServerList.Name = "objServerList"
        Me.objServerList.OwnerItem = Me.mnuSelect
        Me.objServerList.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.objServerList.ShowImageMargin = False
        Me.objServerList.Size = New System.Drawing.Size(36, 4)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(133, 6)
        '
        'AutoDetectToolStripMenuItem
        '
        Me.AutoDetectToolStripMenuItem.Name = "AutoDetectToolStripMenuItem"
        Me.AutoDetectToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.AutoDetectToolStripMenuItem.Text = "Auto Detect"
        '
        'DisableProxyToolStripMenuItem
        '
        Me.DisableProxyToolStripMenuItem.Name = "DisableProxyToolStripMenuItem"
        Me.DisableProxyToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.DisableProxyToolStripMenuItem.Text = "Disable Proxy"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(136, 22)
        Me.mnuExit.Text = "Exit"
        '
        'btnSave
        '
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(237, 262)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.btnSave.Size = New System.Drawing.Size(95, 29)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save && Hide"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Description
        '
        Me.Description.HeaderText = "Description"
        Me.Description.MaxInputLength = 128
        Me.Description.Name = "Description"
        Me.Description.Width = 125
        '
        'clmServer
        '
        Me.clmServer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmServer.HeaderText = "Server/IP"
        Me.clmServer.MaxInputLength = 50
        Me.clmServer.MinimumWidth = 100
        Me.clmServer.Name = "clmServer"
        '
        'clmPort
        '
        Me.clmPort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.clmPort.HeaderText = "Port"
        Me.clmPort.MaxInputLength = 5
        Me.clmPort.Name = "clmPort"
        Me.clmPort.Width = 49
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnSave
        Me.ClientSize = New System.Drawing.Size(344, 300)
        Me.Controls.Add(Me.objList)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proxy List"
        CType(Me.objList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.objMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents objList As System.Windows.Forms.DataGridView
    Friend WithEvents objTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents objMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents mnuShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objServerList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DisableProxyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoDetectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmServer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmPort As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
