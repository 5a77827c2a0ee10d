' Stand-in for the DevComponents DotNetBar controls (AdvTree, ItemPanel, Bar and their items),
' which no package registry serves. Built on Windows Forms' own controls, with only the members
' that StartMenuManager and the W10MPCL stand-in use.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Namespace DotNetBar
    Public Enum eCornerType : Square : End Enum
    Public Enum eItemAlignment : Far : End Enum
    Public Enum eMenuVisibility : VisibleAlways : End Enum
    Public Enum eBarType : StatusBar : End Enum
    Public Enum eDotNetBarStyle : Metro : End Enum
    ''' <summary>
    ''' Vertical is this stub's only value; DotNetBar's eOrientation also has Horizontal.
    ''' </summary>
    Public Enum eOrientation : Vertical : End Enum
    Public Enum eButtonStyle : ImageAndText : End Enum
    Public Enum eHotTrackingStyle : Underline : End Enum

    Public Class ElementStyle
        Public Property Name As String
        Public Property TextColor As Color
        Public Property CornerType As eCornerType
        Public Property [Class] As String
    End Class

    ''' <summary>An item of a panel or bar, shown by a Windows Forms control.</summary>
    Public MustInherit Class BaseItem
        Inherits Component
        Public ReadOnly Ctl As Control

        Protected Sub New(ctl As Control)
            Me.Ctl = ctl
            ctl.AutoSize = True
        End Sub

        Public Property Name As String
        Public Property Stretch As Boolean
        Public Property BeginGroup As Boolean

        Public Property Text As String
            Get
                Return Ctl.Text
            End Get
            Set(value As String)
                Ctl.Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return Ctl.Enabled
            End Get
            Set(value As Boolean)
                Ctl.Enabled = value
            End Set
        End Property
    End Class

    Public Class ButtonItem
        Inherits BaseItem
        Public Event Click As EventHandler

        Public Sub New()
            MyBase.New(New Button With {.FlatStyle = FlatStyle.Flat, .TextImageRelation = TextImageRelation.ImageBeforeText})
            DirectCast(Ctl, Button).FlatAppearance.BorderSize = 0
            AddHandler Ctl.Click, Sub(s, e) RaiseEvent Click(Me, e)
        End Sub

        ''' <summary>Does what a click of the user does.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Public Property Image As Image
            Get
                Return DirectCast(Ctl, Button).Image
            End Get
            Set(value As Image)
                DirectCast(Ctl, Button).Image = value
            End Set
        End Property

        Public Property Cursor As Cursor
            Get
                Return Ctl.Cursor
            End Get
            Set(value As Cursor)
                Ctl.Cursor = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return Ctl.ForeColor
            End Get
            Set(value As Color)
                Ctl.ForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' ButtonStyle and the three hot-tracking settings are only stored. The button always shows
        ''' its image before its text and never changes under the mouse, unlike DotNetBar's
        ''' ButtonItem, which draws by these settings.
        ''' </summary>
        Public Property ButtonStyle As eButtonStyle
        Public Property HotFontUnderline As Boolean
        Public Property HotForeColor As Color
        Public Property HotTrackingStyle As eHotTrackingStyle
    End Class

    Public Class CheckBoxChangeEventArgs
        Inherits EventArgs
    End Class

    Public Class CheckBoxItem
        Inherits BaseItem
        Public Event CheckedChanged(sender As Object, e As CheckBoxChangeEventArgs)

        Public Sub New()
            MyBase.New(New CheckBox)
            AddHandler DirectCast(Ctl, CheckBox).CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(Me, New CheckBoxChangeEventArgs)
        End Sub

        Public Property Checked As Boolean
            Get
                Return DirectCast(Ctl, CheckBox).Checked
            End Get
            Set(value As Boolean)
                DirectCast(Ctl, CheckBox).Checked = value
            End Set
        End Property
    End Class

    Public Class LabelItem
        Inherits BaseItem
        Public Sub New()
            MyBase.New(New Label)
        End Sub
    End Class

    Public Class ControlContainerItem
        Inherits BaseItem
        Public Sub New()
            MyBase.New(New Control)
        End Sub
        Public Property AllowItemResize As Boolean
        Public Property ItemAlignment As eItemAlignment
        Public Property MenuVisibility As eMenuVisibility
    End Class

    Public Class SubItemsCollection
        Inherits List(Of BaseItem)
        Private ReadOnly Owner As Control

        Public Sub New(owner As Control)
            Me.Owner = owner
        End Sub

        ''' <summary>
        ''' Only AddRange puts the items' controls on the panel. Add, inherited from List, keeps the
        ''' item without showing it, unlike DotNetBar, where an item added either way is shown.
        ''' </summary>
        Public Shadows Sub AddRange(items As BaseItem())
            MyBase.AddRange(items)
            For Each added As BaseItem In items
                Owner.Controls.Add(added.Ctl)
            Next
        End Sub
    End Class

    ''' <summary>Shows its items one after the other, down the panel when Vertical.</summary>
    Public Class ItemPanel
        Inherits FlowLayoutPanel
        Public ReadOnly Property Items As New SubItemsCollection(Me)
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property LicenseKey As String
        Public Property ReserveLeftSpace As Boolean

        ''' <summary>
        ''' Always reads Vertical, and setting any value lays the panel out top-down in one column,
        ''' unlike DotNetBar's ItemPanel, which follows the orientation it is given.
        ''' </summary>
        Public Property LayoutOrientation As eOrientation
            Get
                Return eOrientation.Vertical
            End Get
            Set(value As eOrientation)
                FlowDirection = FlowDirection.TopDown
                WrapContents = False
            End Set
        End Property
    End Class

    ''' <summary>The status bar: its items in a row.</summary>
    Public Class Bar
        Inherits ItemPanel
        Implements ISupportInitialize
        Public Property BarType As eBarType
        Public Property IsMaximized As Boolean
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace AdvTree
    Public Class ColumnWidth
        Public Property Absolute As Integer
    End Class

    Public Class ColumnHeader
        Public Property Name As String
        Public Property Text As String
        Public Property Visible As Boolean = True
        Public ReadOnly Property Width As New ColumnWidth
    End Class

    Public Class NodeConnector
        Public Property LineColor As Color
    End Class

    Public Class Cell
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Property Text As String
        Public Property Parent As Node
    End Class

    Public Class CellCollection
        Inherits Collection(Of Cell)
        Private ReadOnly Owner As Node

        Public Sub New(owner As Node)
            Me.Owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            item.Parent = Owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>The nodes of a tree or of a node, kept in the TreeView's own collection.</summary>
    Public Class NodeCollection
        Private ReadOnly Inner As TreeNodeCollection

        Public Sub New(inner As TreeNodeCollection)
            Me.Inner = inner
        End Sub

        Public Sub Add(node As Node)
            Inner.Add(node.TreeNode)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Inner.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Node)
            Return Inner.Cast(Of TreeNode).Select(Function(t) DirectCast(t.Tag, Node)).ToList.GetEnumerator
        End Function
    End Class

    ''' <summary>A row of the tree: its first cell is its name, the others fill the columns.</summary>
    Public Class Node
        Public ReadOnly TreeNode As TreeNode
        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property Nodes As NodeCollection
        Public Property Tag As Object
        Public Property Image As Image
        Public Property Style As ElementStyle

        Public Sub New(text As String)
            TreeNode = New TreeNode(text) With {.Tag = Me}
            Cells = New CellCollection(Me) From {New Cell(text)}
            Nodes = New NodeCollection(TreeNode.Nodes)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return Cells(0).Text
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return TreeNode.Nodes.Count > 0
            End Get
        End Property

        Public Sub Remove()
            TreeNode.Remove()
        End Sub

        ''' <summary>Starts editing the name in place; the tree raises AfterCellEditComplete.</summary>
        Public Sub BeginEdit()
            TreeNode.TreeView.LabelEdit = True
            ' The editor starts from the name cell, which a handler may have set back.
            TreeNode.Text = Text
            TreeNode.BeginEdit()
        End Sub
    End Class

    Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs
        Public ReadOnly Node As Node

        Public Sub New(node As Node, e As MouseEventArgs)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.Node = node
        End Sub
    End Class

    Public Class CellEditEventArgs
        Inherits EventArgs
        Public ReadOnly Cell As Cell

        Public Sub New(cell As Cell)
            Me.Cell = cell
        End Sub
    End Class

    ''' <summary>
    ''' A tree with a header row: each node is drawn with its cells under the visible columns.
    ''' </summary>
    Public Class AdvTree
        Inherits Control
        Implements ISupportInitialize

        Private WithEvents Tree As New TreeView With {.Dock = DockStyle.Fill, .DrawMode = TreeViewDrawMode.OwnerDrawText,
            .FullRowSelect = True, .ShowLines = False, .HideSelection = False}
        Private WithEvents Header As New Panel With {.Dock = DockStyle.Top, .Height = 24}

        Public Event SelectedIndexChanged As EventHandler
        Public Event NodeClick(sender As Object, e As TreeNodeMouseEventArgs)
        Public Event AfterCellEditComplete(sender As Object, e As CellEditEventArgs)

        Public ReadOnly Property Columns As New List(Of ColumnHeader)
        Public ReadOnly Property Styles As New List(Of ElementStyle)
        Public ReadOnly Property Nodes As NodeCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property NodesConnector As NodeConnector
        Public Property NodeStyle As ElementStyle
        Public Property PathSeparator As String
        ''' <summary>
        ''' Only stored: nodes can't be dragged in this stub, unlike AdvTree, where this setting
        ''' turns node drag-and-drop on.
        ''' </summary>
        Public Property DragDropEnabled As Boolean
        Public Property DragDropNodeCopyEnabled As Boolean
        Public Property LicenseKey As String

        Public Sub New()
            Controls.Add(Tree)
            Controls.Add(Header)
            Nodes = New NodeCollection(Tree.Nodes)
        End Sub

        Private Spacing As Integer

        ''' <summary>The space between rows, added to the height of the text.</summary>
        Public Property NodeSpacing As Integer
            Get
                Return Spacing
            End Get
            Set(value As Integer)
                Spacing = value
                Tree.ItemHeight = Font.Height + value
            End Set
        End Property

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            NodeSpacing = Spacing
        End Sub

        Public Property SelectedNode As Node
            Get
                Return Tree.SelectedNode?.Tag
            End Get
            Set(value As Node)
                Tree.SelectedNode = value?.TreeNode
            End Set
        End Property

        Public Sub ExpandAll()
            Tree.ExpandAll()
        End Sub

        Public Sub CollapseAll()
            Tree.CollapseAll()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub Tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles Tree.AfterSelect
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Either button selects the node under the mouse, before a context menu opens.</summary>
        Private Sub Tree_MouseDown(sender As Object, e As MouseEventArgs) Handles Tree.MouseDown
            Dim tn As TreeNode = Tree.GetNodeAt(e.Location)
            If tn IsNot Nothing Then Tree.SelectedNode = tn
        End Sub

        Private Sub Tree_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles Tree.NodeMouseClick
            RaiseEvent NodeClick(Me, New TreeNodeMouseEventArgs(e.Node.Tag, e))
        End Sub

        Private Sub Tree_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles Tree.AfterLabelEdit
            Tree.LabelEdit = False
            If e.Label Is Nothing Then Exit Sub
            Dim nd As Node = e.Node.Tag
            nd.Cells(0).Text = e.Label
            RaiseEvent AfterCellEditComplete(Me, New CellEditEventArgs(nd.Cells(0)))
        End Sub

        Private Sub Header_Paint(sender As Object, e As PaintEventArgs) Handles Header.Paint
            Dim x As Integer = 0
            For Each col In Columns.Where(Function(c) c.Visible)
                TextRenderer.DrawText(e.Graphics, col.Text, Font, New Rectangle(x + 4, 0, col.Width.Absolute - 4, Header.Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                x += col.Width.Absolute
                e.Graphics.DrawLine(SystemPens.ControlDark, x - 1, 0, x - 1, Header.Height)
            Next
        End Sub

        Private Sub Tree_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles Tree.DrawNode
            Dim nd As Node = e.Node.Tag
            ' Only the node's own Style.TextColor is used. NodeStyle, Styles, BackgroundStyle and
            ' NodesConnector are stored but never drawn, unlike AdvTree, which paints with them.
            Dim color As Color = If(nd.Style Is Nothing OrElse nd.Style.TextColor.IsEmpty, ForeColor, nd.Style.TextColor)
            Dim x As Integer = e.Bounds.X
            Dim h As Integer = e.Bounds.Height
            If (e.State And TreeNodeStates.Selected) <> 0 Then
                e.Graphics.FillRectangle(SystemBrushes.Highlight, x, e.Bounds.Y, Width - x, h)
                color = SystemColors.HighlightText
            End If
            If nd.Image IsNot Nothing Then
                e.Graphics.DrawImage(nd.Image, x, e.Bounds.Y + 2, h - 4, h - 4)
                x += h
            End If
            Dim colX As Integer = 0
            For i As Integer = 0 To Math.Min(Columns.Count, nd.Cells.Count) - 1
                If Not Columns(i).Visible Then Continue For
                Dim left As Integer = If(i = 0, x, colX)
                colX += Columns(i).Width.Absolute
                TextRenderer.DrawText(e.Graphics, nd.Cells(i).Text, Font, New Rectangle(left, e.Bounds.Y, colX - left, h), color,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            Next
        End Sub
    End Class
End Namespace
