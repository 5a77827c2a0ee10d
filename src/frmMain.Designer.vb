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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ControlContainerItem2 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.BarStatus = New DevComponents.DotNetBar.Bar()
        Me.liStatus = New DevComponents.DotNetBar.LabelItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AdvTree1 = New DevComponents.AdvTree.AdvTree()
        Me.chName = New DevComponents.AdvTree.ColumnHeader()
        Me.chFilePath = New DevComponents.AdvTree.ColumnHeader()
        Me.chTargetPath = New DevComponents.AdvTree.ColumnHeader()
        Me.chArg = New DevComponents.AdvTree.ColumnHeader()
        Me.chUser = New DevComponents.AdvTree.ColumnHeader()
        Me.chAvailable = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.ipStartMenu = New DevComponents.DotNetBar.ItemPanel()
        Me.biRename = New DevComponents.DotNetBar.ButtonItem()
        Me.biRemove = New DevComponents.DotNetBar.ButtonItem()
        Me.biOpenFolder = New DevComponents.DotNetBar.ButtonItem()
        Me.biLaunch = New DevComponents.DotNetBar.ButtonItem()
        Me.cbiExpandAll = New DevComponents.DotNetBar.CheckBoxItem()
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.AdvTree1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = False
        Me.ControlContainerItem1.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'ControlContainerItem2
        '
        Me.ControlContainerItem2.AllowItemResize = False
        Me.ControlContainerItem2.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ControlContainerItem2.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem2.Name = "ControlContainerItem2"
        '
        'BarStatus
        '
        Me.BarStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.BarStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BarStatus.Font = New System.Drawing.Font("微软雅黑", 9.0!)
        Me.BarStatus.IsMaximized = False
        Me.BarStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.liStatus})
        Me.BarStatus.Location = New System.Drawing.Point(0, 486)
        Me.BarStatus.Name = "BarStatus"
        Me.BarStatus.Size = New System.Drawing.Size(756, 22)
        Me.BarStatus.Stretch = True
        Me.BarStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.BarStatus.TabIndex = 79
        Me.BarStatus.TabStop = False
        '
        'liStatus
        '
        Me.liStatus.Name = "liStatus"
        Me.liStatus.Stretch = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.AdvTree1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(586, 486)
        Me.Panel1.TabIndex = 80
        '
        'AdvTree1
        '
        Me.AdvTree1.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTree1.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.AdvTree1.BackgroundStyle.Class = "TreeBorderKey"
        Me.AdvTree1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdvTree1.Columns.Add(Me.chName)
        Me.AdvTree1.Columns.Add(Me.chFilePath)
        Me.AdvTree1.Columns.Add(Me.chTargetPath)
        Me.AdvTree1.Columns.Add(Me.chArg)
        Me.AdvTree1.Columns.Add(Me.chUser)
        Me.AdvTree1.Columns.Add(Me.chAvailable)
        Me.AdvTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdvTree1.DragDropEnabled = False
        Me.AdvTree1.DragDropNodeCopyEnabled = False
        Me.AdvTree1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.AdvTree1.Location = New System.Drawing.Point(0, 0)
        Me.AdvTree1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.AdvTree1.Name = "AdvTree1"
        Me.AdvTree1.NodesConnector = Me.NodeConnector1
        Me.AdvTree1.NodeSpacing = 12
        Me.AdvTree1.NodeStyle = Me.ElementStyle1
        Me.AdvTree1.PathSeparator = ";"
        Me.AdvTree1.Size = New System.Drawing.Size(586, 486)
        Me.AdvTree1.Styles.Add(Me.ElementStyle1)
        Me.AdvTree1.TabIndex = 13
        '
        'chName
        '
        Me.chName.Name = "chName"
        Me.chName.Text = "名称"
        Me.chName.Width.Absolute = 350
        '
        'chFilePath
        '
        Me.chFilePath.Name = "chFilePath"
        Me.chFilePath.Text = "文件名"
        Me.chFilePath.Width.Absolute = 40
        '
        'chTargetPath
        '
        Me.chTargetPath.Name = "chTargetPath"
        Me.chTargetPath.Text = "目标路径"
        Me.chTargetPath.Width.Absolute = 150
        '
        'chArg
        '
        Me.chArg.Name = "chArg"
        Me.chArg.Text = "参数"
        Me.chArg.Width.Absolute = 150
        '
        'chUser
        '
        Me.chUser.Name = "chUser"
        Me.chUser.Text = "用户"
        Me.chUser.Width.Absolute = 100
        '
        'chAvailable
        '
        Me.chAvailable.Name = "chAvailable"
        Me.chAvailable.Text = "可用性"
        Me.chAvailable.Width.Absolute = 80
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'ipStartMenu
        '
        Me.ipStartMenu.AllowDrop = True
        '
        '
        '
        Me.ipStartMenu.BackgroundStyle.Class = ""
        Me.ipStartMenu.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ipStartMenu.ContainerControlProcessDialogKey = True
        Me.ipStartMenu.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ipStartMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ipStartMenu.DragDropSupport = True
        Me.ipStartMenu.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biRename, Me.biRemove, Me.biOpenFolder, Me.biLaunch, Me.cbiExpandAll})
        Me.ipStartMenu.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipStartMenu.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.ipStartMenu.Location = New System.Drawing.Point(586, 0)
        Me.ipStartMenu.Name = "ipStartMenu"
        Me.ipStartMenu.ReserveLeftSpace = False
        Me.ipStartMenu.Size = New System.Drawing.Size(170, 486)
        Me.ipStartMenu.TabIndex = 81
        '
        'biRename
        '
        Me.biRename.BeginGroup = True
        Me.biRename.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biRename.Cursor = System.Windows.Forms.Cursors.Hand
        Me.biRename.ForeColor = System.Drawing.SystemColors.Highlight
        Me.biRename.HotFontUnderline = True
        Me.biRename.HotForeColor = System.Drawing.SystemColors.HotTrack
        Me.biRename.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
        Me.biRename.Name = "biRename"
        Me.biRename.Text = "重命名"
        '
        'biRemove
        '
        Me.biRemove.BeginGroup = True
        Me.biRemove.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.biRemove.ForeColor = System.Drawing.SystemColors.Highlight
        Me.biRemove.HotFontUnderline = True
        Me.biRemove.HotForeColor = System.Drawing.SystemColors.HotTrack
        Me.biRemove.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
        Me.biRemove.Name = "biRemove"
        Me.biRemove.Text = "删除"
        '
        'biOpenFolder
        '
        Me.biOpenFolder.BeginGroup = True
        Me.biOpenFolder.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biOpenFolder.ForeColor = System.Drawing.SystemColors.Highlight
        Me.biOpenFolder.HotFontUnderline = True
        Me.biOpenFolder.HotForeColor = System.Drawing.SystemColors.HotTrack
        Me.biOpenFolder.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
        Me.biOpenFolder.Name = "biOpenFolder"
        Me.biOpenFolder.Text = "打开文件夹位置"
        '
        'biLaunch
        '
        Me.biLaunch.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biLaunch.ForeColor = System.Drawing.SystemColors.Highlight
        Me.biLaunch.HotFontUnderline = True
        Me.biLaunch.HotForeColor = System.Drawing.SystemColors.HotTrack
        Me.biLaunch.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
        Me.biLaunch.Name = "biLaunch"
        Me.biLaunch.Text = "打开"
        '
        'cbiExpandAll
        '
        Me.cbiExpandAll.Name = "cbiExpandAll"
        Me.cbiExpandAll.Text = "全部展开"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(756, 508)
        Me.Controls.Add(Me.ipStartMenu)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BarStatus)
        Me.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.AdvTree1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ControlContainerItem1 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ControlContainerItem2 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents BarStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AdvTree1 As DevComponents.AdvTree.AdvTree
    Friend WithEvents chName As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chFilePath As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chTargetPath As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chArg As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chUser As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chAvailable As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ipStartMenu As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents biRename As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRemove As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biLaunch As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents liStatus As DevComponents.DotNetBar.LabelItem
    Friend WithEvents cbiExpandAll As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents biOpenFolder As DevComponents.DotNetBar.ButtonItem

End Class
