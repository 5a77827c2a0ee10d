' Stand-in for the maker's shared library W10MPCL, which can't be had: only the members that
' StartMenuManager calls, each doing its work with .NET's and Windows Forms' own means.
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Public Class DetectWindowsVersion
    ''' <summary>Windows 10 or later; Mono's Unix platform stands in for Windows here.</summary>
    Public Shared Function WindowsVersionOK() As Boolean
        Return Environment.OSVersion.Platform = PlatformID.Unix OrElse Environment.OSVersion.Version.Major >= 10
    End Function
End Class

Public Class InstanceRunning
    ''' <summary>
    ''' True when another process of this program runs. Mono names another process by its runtime,
    ''' so there the .exe in its command line tells the program.
    ''' </summary>
    Public Shared Function InstanceRunning() As Boolean
        Dim self As Process = Process.GetCurrentProcess
        Dim program As String = Path.GetFileName(Environment.GetCommandLineArgs()(0))
        Return Process.GetProcesses.Any(Function(p) p.Id <> self.Id AndAlso (p.ProcessName = self.ProcessName OrElse ProgramOf(p.Id) = program))
    End Function

    Private Shared Function ProgramOf(id As Integer) As String
        Dim cmdline As String = "/proc/" & id & "/cmdline"
        If Not File.Exists(cmdline) Then Return Nothing
        Return Path.GetFileName(File.ReadAllText(cmdline).Split(ChrW(0)).FirstOrDefault(Function(arg) arg.EndsWith(".exe")))
    End Function
End Class

''' <summary>
''' The registration check stays in force: this stand-in has no registration to find, so it
''' answers unregistered. Only a test's own call sets Registered.
''' </summary>
Public Class RegisterPWDOK
    Friend Shared Registered As Boolean

    Public Shared Function RegisteredAndPasswordOK(owner As IWin32Window) As Boolean
        If Not Registered Then MessageBox.Show(owner, "This copy is not registered.", "", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Return Registered
    End Function
End Class

''' <summary>The splash form shown while the program loads.</summary>
Public Class frmInitializing
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(240, 60)
        Controls.Add(New Label With {.Text = "Initializing...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class

Public Class FormSetting
    ''' <summary>Gives the form and all its controls the font size chosen in the settings file.</summary>
    Public Shared Sub SetFormAllControlsFontSize(ctl As Control)
        Dim size As Single
        If Single.TryParse(MyClsAccessINI.INIRead(MultiLanguage.SettingsFile, "Settings", "FontSize"), size) Then SetFontSize(ctl, size)
    End Sub

    Private Shared Sub SetFontSize(ctl As Control, size As Single)
        ctl.Font = New Font(ctl.Font.FontFamily, size)
        For Each child As Control In ctl.Controls
            SetFontSize(child, size)
        Next
    End Sub

    ''' <summary>Fits the form's height to the screen's working area.</summary>
    Public Shared Sub SetFormHeightByScreenScale(form As Form, keepCentred As Boolean)
        Dim area As Rectangle = Screen.FromControl(form).WorkingArea
        form.Height = Math.Min(form.Height, area.Height)
        If keepCentred Then form.Location = New Point(area.X + (area.Width - form.Width) \ 2, area.Y + (area.Height - form.Height) \ 2)
    End Sub
End Class

Public Class DPI
    Public Shared Function GetDPIScale() As Single
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return g.DpiX / 96
        End Using
    End Function

    Public Shared Sub SetAdvTreeColumnWidth(tree As AdvTree)
        Dim scale As Single = GetDPIScale()
        For Each col In tree.Columns
            col.Width.Absolute = CInt(col.Width.Absolute * scale)
        Next
    End Sub

    Public Shared Sub SetAdvTreeRowHeight(tree As AdvTree)
        tree.NodeSpacing = CInt(tree.NodeSpacing * GetDPIScale())
    End Sub

    Public Shared Sub SetItemPanelItemSpacing16Ico(panel As ItemPanel)
        Dim spacing As New Padding(CInt(3 * GetDPIScale()))
        For Each item In panel.Items
            item.Ctl.Margin = spacing
        Next
    End Sub
End Class

Public Class MyClsIcon
    Public Enum MyProjectIconIndex
        EditFolderDPMIconInex
        DeleteIconIndex
        RunIconIndex
        OpenFolderIcon
    End Enum

    Public Enum IconSize
        LargeIcon = 32
    End Enum

    ''' <summary>The maker's icon library can't be had: a blank placeholder of the scaled size.</summary>
    Public Shared Function GetImageFromMyDLLByDPI(index As MyProjectIconIndex, size As Integer) As Image
        Dim side As Integer = CInt(size * DPI.GetDPIScale())
        Return New Bitmap(side, side)
    End Function

    ''' <summary>The file's icon where the platform gives one, else a blank placeholder.</summary>
    Public Shared Function GetFileFolderDefaultIcon(path As String, size As IconSize) As Icon
        Try
            Return Icon.ExtractAssociatedIcon(path)
        Catch ex As Exception
            Return Icon.FromHandle(New Bitmap(size, size).GetHicon)
        End Try
    End Function
End Class

Public Class FileDirectoryInfo
    Public Shared Function GetFileFolderDisplayName(path As String) As String
        Return IO.Path.GetFileName(path)
    End Function

    Public Shared Function IsFolderNoFile(path As String) As Boolean
        Return Directory.Exists(path)
    End Function
End Class

Public Class Shortcut
    Public Shared Function GetShortcutDisplayName(path As String, withExtension As Boolean) As String
        Return If(withExtension, IO.Path.GetFileName(path), IO.Path.GetFileNameWithoutExtension(path))
    End Function
End Class

Public Class MyClsAccessINI
    ''' <summary>The key's value in the section, or "" where the file, section or key is missing.</summary>
    Public Shared Function INIRead(file As String, section As String, key As String) As String
        If Not IO.File.Exists(file) Then Return ""
        Dim inSection As Boolean = False
        For Each line In IO.File.ReadAllLines(file).Select(Function(l) l.Trim)
            If line.StartsWith("[") Then
                inSection = String.Equals(line, "[" & section & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso line.Contains("=") AndAlso String.Equals(line.Split("="c)(0).Trim, key, StringComparison.OrdinalIgnoreCase) Then
                Return line.Substring(line.IndexOf("="c) + 1).Trim
            End If
        Next
        Return ""
    End Function
End Class

Public Class FileOperate
    ''' <summary>
    ''' Deletes the file, or the folder with all below it; 0 on success. There is no recycle bin
    ''' here, so allowUndo has no effect.
    ''' </summary>
    Public Shared Function ShellDirectDelete(path As String, allowUndo As Boolean) As Short
        Try
            If Directory.Exists(path) Then
                Directory.Delete(path, True)
            ElseIf IO.File.Exists(path) Then
                IO.File.Delete(path)
            Else
                Return 2
            End If
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function
End Class

''' <summary>Gives the tree's nodes a right-click menu of the given buttons.</summary>
Public Class CreateDevContextMenu
    Private ReadOnly Tree As AdvTree
    Private ReadOnly Menu As ContextMenuStrip
    Private ReadOnly Buttons As ButtonItem()

    Public Sub New(tree As AdvTree, panel As ItemPanel, menu As ContextMenuStrip, buttons As ButtonItem())
        Me.Tree = tree
        Me.Menu = If(menu, New ContextMenuStrip)
        Me.Buttons = buttons
    End Sub

    ''' <summary>
    ''' The tree selects a node on the right mouse button; the menu then shows each button's
    ''' text and image, enabled as the button is, and an entry clicks its button.
    ''' </summary>
    Public Sub ContextMenuFromItemPanelForAdvTreeNode()
        Tree.ContextMenuStrip = Menu
        AddHandler Menu.Opening, Sub()
                                     Menu.Items.Clear()
                                     For Each b In Buttons
                                         Menu.Items.Add(b.Text, b.Image, Sub() b.PerformClick()).Enabled = b.Enabled
                                     Next
                                 End Sub
    End Sub
End Class
