<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmManager))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextFooterMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuService = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuInstall = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuUninstall = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.LabelServiceStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BtnAddPrinter = New System.Windows.Forms.Button()
        Me.Grid = New System.Windows.Forms.DataGridView()
        Me.ContextFooterMenu.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.ContextFooterMenu
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "NotifyIcon1"
        Me.NotifyIcon.Visible = True
        '
        'ContextFooterMenu
        '
        Me.ContextFooterMenu.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextFooterMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolOpen, Me.ToolStripSeparator3, Me.ToolStart, Me.ToolStop, Me.ToolStripSeparator5, Me.ToolExit})
        Me.ContextFooterMenu.Name = "ContextMenu"
        Me.ContextFooterMenu.Size = New System.Drawing.Size(148, 168)
        '
        'ToolOpen
        '
        Me.ToolOpen.Name = "ToolOpen"
        Me.ToolOpen.Size = New System.Drawing.Size(147, 38)
        Me.ToolOpen.Text = "&Open"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(144, 6)
        '
        'ToolStart
        '
        Me.ToolStart.Name = "ToolStart"
        Me.ToolStart.Size = New System.Drawing.Size(147, 38)
        Me.ToolStart.Text = "&Start"
        '
        'ToolStop
        '
        Me.ToolStop.Name = "ToolStop"
        Me.ToolStop.Size = New System.Drawing.Size(147, 38)
        Me.ToolStop.Text = "S&top"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(144, 6)
        '
        'ToolExit
        '
        Me.ToolExit.Name = "ToolExit"
        Me.ToolExit.Size = New System.Drawing.Size(147, 38)
        Me.ToolExit.Text = "E&xit"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.GripMargin = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuService, Me.MenuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.MenuStrip1.Size = New System.Drawing.Size(1134, 38)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuFile
        '
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOption, Me.ToolStripSeparator4, Me.MenuClose})
        Me.MenuFile.Name = "MenuFile"
        Me.MenuFile.Size = New System.Drawing.Size(71, 38)
        Me.MenuFile.Text = "&File"
        '
        'MenuOption
        '
        Me.MenuOption.Name = "MenuOption"
        Me.MenuOption.Size = New System.Drawing.Size(221, 44)
        Me.MenuOption.Text = "&Option"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(218, 6)
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(221, 44)
        Me.MenuClose.Text = "C&lose"
        '
        'MenuService
        '
        Me.MenuService.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemStart, Me.MenuItemStop, Me.ToolStripSeparator1, Me.MenuInstall, Me.MenuUninstall})
        Me.MenuService.Name = "MenuService"
        Me.MenuService.Size = New System.Drawing.Size(110, 38)
        Me.MenuService.Text = "&Service"
        '
        'MenuItemStart
        '
        Me.MenuItemStart.Name = "MenuItemStart"
        Me.MenuItemStart.Size = New System.Drawing.Size(359, 44)
        Me.MenuItemStart.Text = "&Start"
        '
        'MenuItemStop
        '
        Me.MenuItemStop.Name = "MenuItemStop"
        Me.MenuItemStop.Size = New System.Drawing.Size(359, 44)
        Me.MenuItemStop.Text = "S&top"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(356, 6)
        '
        'MenuInstall
        '
        Me.MenuInstall.Name = "MenuInstall"
        Me.MenuInstall.Size = New System.Drawing.Size(359, 44)
        Me.MenuInstall.Text = "&Install"
        '
        'MenuUninstall
        '
        Me.MenuUninstall.Name = "MenuUninstall"
        Me.MenuUninstall.Size = New System.Drawing.Size(359, 44)
        Me.MenuUninstall.Text = "&Uninstall"
        '
        'MenuHelp
        '
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuAbout})
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(84, 38)
        Me.MenuHelp.Text = "&Help"
        '
        'MenuAbout
        '
        Me.MenuAbout.Name = "MenuAbout"
        Me.MenuAbout.Size = New System.Drawing.Size(212, 44)
        Me.MenuAbout.Text = "&About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LabelServiceStatus, Me.LabelStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 874)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(2, 0, 20, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1134, 30)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'LabelServiceStatus
        '
        Me.LabelServiceStatus.AutoSize = False
        Me.LabelServiceStatus.Name = "LabelServiceStatus"
        Me.LabelServiceStatus.Size = New System.Drawing.Size(150, 20)
        Me.LabelServiceStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStatus
        '
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(962, 20)
        Me.LabelStatus.Spring = True
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnAddPrinter
        '
        Me.BtnAddPrinter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAddPrinter.Location = New System.Drawing.Point(896, 65)
        Me.BtnAddPrinter.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnAddPrinter.Name = "BtnAddPrinter"
        Me.BtnAddPrinter.Size = New System.Drawing.Size(220, 56)
        Me.BtnAddPrinter.TabIndex = 10
        Me.BtnAddPrinter.Text = "Add printer"
        Me.BtnAddPrinter.UseVisualStyleBackColor = True
        '
        'Grid
        '
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.AllowUserToResizeRows = False
        Me.Grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid.Location = New System.Drawing.Point(18, 131)
        Me.Grid.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grid.Name = "Grid"
        Me.Grid.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.CornflowerBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.Grid.RowHeadersVisible = False
        Me.Grid.RowHeadersWidth = 30
        Me.Grid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.Grid.RowTemplate.Height = 30
        Me.Grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid.Size = New System.Drawing.Size(1098, 602)
        Me.Grid.TabIndex = 11
        '
        'FrmManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1134, 904)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.BtnAddPrinter)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ValtaTro Agent"
        Me.ContextFooterMenu.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NotifyIcon As NotifyIcon
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MenuService As ToolStripMenuItem
    Friend WithEvents MenuItemStart As ToolStripMenuItem
    Friend WithEvents MenuItemStop As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MenuHelp As ToolStripMenuItem
    Friend WithEvents MenuAbout As ToolStripMenuItem
    Friend WithEvents ContextFooterMenu As ContextMenuStrip
    Friend WithEvents ToolOpen As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStart As ToolStripMenuItem
    Friend WithEvents ToolStop As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolExit As ToolStripMenuItem
    Friend WithEvents MenuInstall As ToolStripMenuItem
    Friend WithEvents MenuUninstall As ToolStripMenuItem
    Friend WithEvents MenuFile As ToolStripMenuItem
    Friend WithEvents MenuOption As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents MenuClose As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents LabelServiceStatus As ToolStripStatusLabel
    Friend WithEvents LabelStatus As ToolStripStatusLabel
    Friend WithEvents BtnAddPrinter As Button
    Friend WithEvents Grid As DataGridView
End Class
