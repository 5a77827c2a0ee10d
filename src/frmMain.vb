' Lists the Start Menu shortcuts of all users and of the current user in a tree, with folders as
' branches, and lets the user rename, delete, launch or open them. Load fills the tree through
' GetAllItems, which gives each node fixed cells: full path, target, arguments, user and
' availability; every later handler reads the full path from Cells(1). Nodes are told apart by a
' Tag of "File" or "Folder", and ButtonStatus re-enables the menu items after selection or
' removal. In select mode a click on a shortcut writes its name and path to a temp file and ends
' the process, instead of editing anything.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.IO
Imports System.Runtime.InteropServices
Imports W10MPCL

Public Class frmMain
    ''' <summary>
    ''' Hand-off file for select mode: AdvTree1_NodeClick writes one "name;path" line here just
    ''' before the process ends.
    ''' </summary>
    Dim CreateTempFilePath As String = Environment.ExpandEnvironmentVariables("%Temp%\ITeMCreateTaskArg.ini")
    Dim CUStartMenuPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Windows\Start Menu"
    Dim AUStartMenuPath As String = Environment.ExpandEnvironmentVariables("%ProgramData%") & "\Microsoft\Windows\Start Menu"
    ''' <summary>
    ''' Shared red text style given to nodes whose target is missing and to empty folders;
    ''' ButtonStatus recognises such files by comparing Cells(5) to strPathUnavailable, so that text
    ''' must stay in step with the style.
    ''' </summary>
    Dim ESNodeUnavailable As New ElementStyle
    Dim strPathUnavailable As String = "可用性错误(Path unavailable)"
    Dim strConfirmRemove As String = "确定要删除该快捷方式？"
    Dim strAvailableItems As String = "可用项目(Available items):"
    Dim strAllUsers As String = "所有用户(All Users)"
    Dim strCurrentUser As String = "当前用户(Current User)"

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The initializing form is shown first, and DoEvents lets it paint before the slow tree
        ' scan blocks the UI thread.
        Dim frmInit As New frmInitializing
        frmInit.Show(Me)
        Application.DoEvents()

        '多语言
        MultiLanguage()

        ' Strings are translated before this line so that the title uses the translated AppTitle.
        Me.Text = AppTitle & " V" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor

        '检查系统版本,已经实例运行,已注册并输入加载密码
        If (Not DetectWindowsVersion.WindowsVersionOK) OrElse
                (InstanceRunning.InstanceRunning) OrElse
                    (Not RegisterPWDOK.RegisteredAndPasswordOK(Me)) Then
            End
        End If

        ' If any startup check fails, End terminates the process before any tree building.
        SetDPIScale()

        '字体大小
        FormSetting.SetFormAllControlsFontSize(Me)

        '隐藏隐藏列
        AdvTree1.Columns(1).Visible = False
        AdvTree1.Columns(2).Visible = False
        AdvTree1.Columns(3).Visible = False

        '设置错误节点的样式
        ESNodeUnavailable.TextColor = Color.Red
        ESNodeUnavailable.Name = "ESNodeUnavailable"
        AdvTree1.Styles.Add(ESNodeUnavailable)

        '动态添加菜单
        Dim biArray As ButtonItem() = {biRemove, biRename, biLaunch}

        Dim ctxMenu As New W10MPCL.CreateDevContextMenu(AdvTree1, ipStartMenu, Nothing, biArray)
        ctxMenu.ContextMenuFromItemPanelForAdvTreeNode()

        '获取所有开始菜单项
        Call GetAllItems(AUStartMenuPath, AdvTree1.Nodes, True, strAllUsers)
        Call GetAllItems(CUStartMenuPath, AdvTree1.Nodes, True, strCurrentUser)

        liStatus.Text = strAvailableItems & " " & GetItemCounts(AdvTree1.Nodes)

        '选择模式
        If IsSelectMode Then
            cbiExpandAll.Checked = True
        End If

        '按钮状态
        ButtonStatus()

        '设置窗体高度
        FormSetting.SetFormHeightByScreenScale(Me, True)

        frmInit.Close()

        Opacity = 100
    End Sub

    Private Sub MultiLanguage()
        ' With the default language the Chinese/English strings declared on the fields are kept
        ' unchanged; otherwise each control and string is replaced by the text for its numeric id.
        If W10MPCL.MultiLanguage.CurrentLanguage = W10MPCL.MultiLanguage.LanguageType.Default.ToString Then
            Exit Sub
        Else
            AppTitle = W10MPCL.MultiLanguage.AssemblyTitleUpdateLangText(2661)

            '窗体的控件
            W10MPCL.MultiLanguage.ComponentUpdateLangText(chName, 6) '名称(Name)
            W10MPCL.MultiLanguage.ComponentUpdateLangText(chUser, 52) '用户(User)
            W10MPCL.MultiLanguage.ComponentUpdateLangText(chAvailable, 85) '可用性(Available)

            W10MPCL.MultiLanguage.ComponentUpdateLangText(biRename, 42) '重命名(Rename)
            W10MPCL.MultiLanguage.ComponentUpdateLangText(biRemove, 45) '删除(Remove)
            W10MPCL.MultiLanguage.ComponentUpdateLangText(biLaunch, 823) '启动程序(Launch)
            W10MPCL.MultiLanguage.ComponentUpdateLangText(biOpenFolder, 183) '打开文件夹位置(Open folder location)

            W10MPCL.MultiLanguage.ComponentUpdateLangText(cbiExpandAll, 917) '全部展开(Expand all)

            W10MPCL.MultiLanguage.StringUpdateLangText(strPathUnavailable, 94) '可用性错误(Path unavailable)
            W10MPCL.MultiLanguage.StringUpdateLangText(strConfirmRemove, 944) '确定要删除该快捷方式?
            W10MPCL.MultiLanguage.StringUpdateLangText(strAvailableItems, 24) '可用项目(Available items):
            W10MPCL.MultiLanguage.StringUpdateLangText(strAllUsers, 112) '所有用户(All Users)
            W10MPCL.MultiLanguage.StringUpdateLangText(strCurrentUser, 111) '当前用户(Current User)

        End If
    End Sub

    Private Sub SetDPIScale()
        ' Base icon size of 16, passed with each icon index to the DPI-aware icon loader for the
        ' four menu items.
        Dim menuItemDefaultSize As Integer = 16

        biRename.Image = MyClsIcon.GetImageFromMyDLLByDPI(MyClsIcon.MyProjectIconIndex.EditFolderDPMIconInex, menuItemDefaultSize)
        biRemove.Image = MyClsIcon.GetImageFromMyDLLByDPI(MyClsIcon.MyProjectIconIndex.DeleteIconIndex, menuItemDefaultSize)
        biLaunch.Image = MyClsIcon.GetImageFromMyDLLByDPI(MyClsIcon.MyProjectIconIndex.RunIconIndex, menuItemDefaultSize)
        biOpenFolder.Image = MyClsIcon.GetImageFromMyDLLByDPI(MyClsIcon.MyProjectIconIndex.OpenFolderIcon, menuItemDefaultSize)

        DPI.SetAdvTreeColumnWidth(AdvTree1)
        DPI.SetAdvTreeRowHeight(AdvTree1)
        DPI.SetItemPanelItemSpacing16Ico(ipStartMenu)
    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Application.Exit alone leaves the process running until the message loop ends; End stops
        ' it at once.
        Application.Exit()
        Application.DoEvents()
        End
    End Sub

    ''' <summary>
    ''' Adds one node per subfolder and per .lnk or .appref-ms file under LnkDirectory, recursing
    ''' into subfolders when Recursion is True; other file types are skipped and an unreadable
    ''' directory just adds nothing.
    ''' </summary>
    Private Sub GetAllItems(ByVal LnkDirectory As String, ByVal objNC As NodeCollection, ByVal Recursion As Boolean, ByVal UserType As String)
        Try
            Dim objDir As New DirectoryInfo(LnkDirectory)
            Dim objFiles() As FileSystemInfo = objDir.GetFileSystemInfos

            For Each objFile As FileSystemInfo In objFiles
                If TypeOf objFile Is DirectoryInfo Then
                    If Recursion = True Then
                        ' The folder node is added to the tree before its contents are read, so a
                        ' folder that fails to list still appears, with no children, and
                        ' CheckAllFolders later marks it unavailable.
                        Dim objNode As Node = New Node(FileDirectoryInfo.GetFileFolderDisplayName(objFile.FullName))
                        '完整路径
                        objNode.Cells.Add(New Cell(objFile.FullName))
                        'target path
                        objNode.Cells.Add(New Cell(""))
                        'arguments
                        objNode.Cells.Add(New Cell(""))
                        '用户
                        objNode.Cells.Add(New Cell(UserType))
                        '可用性
                        objNode.Cells.Add(New Cell(""))

                        objNode.Image = MyClsIcon.GetFileFolderDefaultIcon(objFile.FullName, MyClsIcon.IconSize.LargeIcon).ToBitmap
                        objNode.Tag = "Folder"
                        objNC.Add(objNode)
                        GetAllItems(objFile.FullName, objNode.Nodes, Recursion, UserType)
                    End If
                ElseIf TypeOf objFile Is FileInfo Then
                    ' Each file has its own Try, so one unreadable shortcut is skipped without
                    ' stopping the rest of the folder.
                    Try
                        Dim objEx As String = System.IO.Path.GetExtension(objFile.FullName)
                        Dim lnkpath As String = ""
                        Dim lnkargu As String = ""

                        If objEx.ToLower = ".lnk" OrElse objEx.ToLower = ".appref-ms" Then
                            Dim objNode As Node = New Node(W10MPCL.Shortcut.GetShortcutDisplayName(objFile.FullName, False))
                            If objEx.ToLower = ".lnk" Then
                                Dim newshortcut As New ShellShortcut(objFile.FullName)
                                lnkpath = newshortcut.Path
                                lnkargu = newshortcut.Arguments
                            Else
                                ' An .appref-ms file is read as an INI file, and its target is the
                                ' Url key of the Reference section; its arguments stay empty.
                                lnkpath = MyClsAccessINI.INIRead(objFile.FullName, "Reference", "Url")
                            End If

                            '完整路径
                            objNode.Cells.Add(New Cell(objFile.FullName))
                            'target path
                            objNode.Cells.Add(New Cell(lnkpath))
                            'arguments
                            objNode.Cells.Add(New Cell(lnkargu))
                            '用户
                            objNode.Cells.Add(New Cell(UserType))

                            Dim IsTargetExist As Boolean

                            ' The target is checked as a folder or a file depending on the form of
                            ' its path, so a shortcut to a folder is not wrongly flagged.
                            If FileDirectoryInfo.IsFolderNoFile(lnkpath) Then
                                IsTargetExist = Directory.Exists(lnkpath)
                            Else
                                IsTargetExist = File.Exists(lnkpath)
                            End If

                            ' Only a .lnk with a non-empty target that does not exist is flagged;
                            ' .appref-ms entries and shortcuts with no file target always count as
                            ' available.
                            If objEx.ToLower <> ".appref-ms" AndAlso lnkpath <> "" AndAlso Not IsTargetExist Then
                                '可用性
                                objNode.Cells.Add(New Cell(strPathUnavailable))
                                objNode.Style = ESNodeUnavailable
                            Else
                                '可用性
                                objNode.Cells.Add(New Cell(""))
                            End If

                            objNode.Image = MyClsIcon.GetFileFolderDefaultIcon(objFile.FullName, MyClsIcon.IconSize.LargeIcon).ToBitmap
                            objNode.Tag = "File"
                            objNC.Add(objNode)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

        ' Runs over the whole tree, not just objNC, each time a GetAllItems call ends, nested
        ' calls included.
        CheckAllFolders(AdvTree1.Nodes)
    End Sub

    ''' <summary>
    ''' Marks every childless folder as unavailable, except one whose name is "Startup", and
    ''' descends into folders that have children; file nodes are left as they are.
    ''' </summary>
    Private Sub CheckAllFolders(objNC As NodeCollection)
        For Each fl As Node In objNC
            If fl.Tag = "Folder" Then
                If Not fl.HasChildNodes Then
                    If Path.GetFileName(fl.Cells(1).Text) <> "Startup" Then
                        '可用性
                        fl.Cells(5).Text = strPathUnavailable
                        fl.Style = ESNodeUnavailable
                    End If
                Else
                    CheckAllFolders(fl.Nodes)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts shortcut nodes at any depth and ignores folders; for example a root folder with two
    ''' shortcuts plus a subfolder holding one gives 3.
    ''' </summary>
    Private Function GetItemCounts(objNC As NodeCollection)
        Dim c As Integer
        For Each fl As Node In objNC
            If fl.Tag = "File" Then
                c += 1
            ElseIf fl.HasChildNodes Then
                c += GetItemCounts(fl.Nodes)
            End If
        Next
        Return c
    End Function

    Private Sub biRename_Click(sender As Object, e As EventArgs) Handles biRename.Click
        AdvTree1.SelectedNode.BeginEdit()
    End Sub

    Private Sub biRemove_Click(sender As Object, e As EventArgs) Handles biRemove.Click
        If MessageBox.Show(strConfirmRemove & " ", AppTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
            Try
                Dim strPath As String = AdvTree1.SelectedNode.Cells(1).Text
                ' A result of 0 is taken as success; only then is the node taken out of the tree,
                ' so after a failed delete the node stays.
                Dim iResult As Short = FileOperate.ShellDirectDelete(strPath, False)
                AdvTree1.SelectedNode.Cells(1).Text = strPath
                If iResult = 0 Then AdvTree1.SelectedNode.Remove()
            Catch ex As Exception
            End Try
            ' The count is read again from the tree, so it reflects the removed node.
            liStatus.Text = strAvailableItems & " " & GetItemCounts(AdvTree1.Nodes)
        End If
        ButtonStatus()
    End Sub

    Private Sub biOpenFolder_Click(sender As Object, e As EventArgs) Handles biOpenFolder.Click
        Try
            Dim proOpenStartmenu As New Process
            ' Starting a process on a folder path lets the shell open that folder.
            proOpenStartmenu.StartInfo.FileName = AdvTree1.SelectedNode.Cells(1).Text
            proOpenStartmenu.Start()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub biLaunch_Click(sender As Object, e As EventArgs) Handles biLaunch.Click
        Try
            Dim proLaunch As New Process
            ' Starts the shortcut file itself, not its stored target, so the shell applies the
            ' shortcut's own arguments and working folder.
            proLaunch.StartInfo.FileName = AdvTree1.SelectedNode.Cells(1).Text
            proLaunch.Start()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cbiExpandAll_CheckedChanged(sender As Object, e As CheckBoxChangeEventArgs) Handles cbiExpandAll.CheckedChanged
        If cbiExpandAll.Checked Then
            AdvTree1.ExpandAll()
        Else
            AdvTree1.CollapseAll()
        End If
    End Sub

    Private Sub AdvTree1_AfterCellEditComplete(sender As Object, e As CellEditEventArgs) Handles AdvTree1.AfterCellEditComplete
        Dim nd As Node = e.Cell.Parent
        Dim strOldPath As String = nd.Cells(1).Text
        Try
            If nd.Tag = "File" Then
                Dim strDirectory As String = System.IO.Path.GetDirectoryName(strOldPath)
                Dim strExtension As String = System.IO.Path.GetExtension(strOldPath)
                ' The edited name replaces only the file name and the extension is kept; for
                ' example "...\Programs\Foo.lnk" edited to "Bar" becomes "...\Programs\Bar.lnk".
                Dim strNewPath As String = strDirectory & "\" & nd.Text & strExtension
                My.Computer.FileSystem.RenameFile(strOldPath, nd.Text & strExtension)
                nd.Cells(1).Text = strNewPath
            Else
                ' A folder is renamed in place within the same parent directory, and its node text
                ' becomes the new folder name.
                Dim strNewPath As String = System.IO.Path.GetDirectoryName(strOldPath) & "\" & nd.Text
                My.Computer.FileSystem.RenameDirectory(strOldPath, nd.Text)
                nd.Cells(1).Text = strNewPath
                ' The nodes below keep their full paths under the folder's new path.
                UpdateChildPaths(nd.Nodes, strOldPath, strNewPath)
            End If
        Catch ex As Exception
            ' The rename failed: the node gets back the name the file or folder still has.
            e.Cell.Text = If(nd.Tag = "File", W10MPCL.Shortcut.GetShortcutDisplayName(strOldPath, False), FileDirectoryInfo.GetFileFolderDisplayName(strOldPath))
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub UpdateChildPaths(objNC As NodeCollection, OldPath As String, NewPath As String)
        For Each fl As Node In objNC
            ' Replaces the old folder prefix of each descendant path; for example, with
            ' "...\Tools" renamed to "...\Utils", "...\Tools\a.lnk" becomes "...\Utils\a.lnk".
            ' Every path below must start with OldPath.
            fl.Cells(1).Text = NewPath & fl.Cells(1).Text.Substring(OldPath.Length)
            UpdateChildPaths(fl.Nodes, OldPath, NewPath)
        Next
    End Sub

    Private Sub AdvTree1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AdvTree1.SelectedIndexChanged
        ButtonStatus()
    End Sub

    Private Sub AdvTree1_NodeClick(sender As Object, e As TreeNodeMouseEventArgs) Handles AdvTree1.NodeClick
        If IsSelectMode Then
            Dim objNode As Node = AdvTree1.SelectedNode
            ' Clicks on folders do nothing in select mode; only a shortcut ends the selection.
            If objNode.Tag = "File" Then
                Dim itemText As String = objNode.Text & ";" & objNode.Cells(1).Text
                Dim sw As New StreamWriter(CreateTempFilePath)
                sw.WriteLine(itemText)
                sw.Close()
                Application.Exit()
                Application.DoEvents()
                End
            End If
        End If
    End Sub

    Private Sub ButtonStatus()
        ' With no items at all the whole panel is disabled and the per-item rules below are
        ' skipped.
        If AdvTree1.Nodes.Count = 0 Then
            ipStartMenu.Enabled = False
            Exit Sub
        End If


        ' Select mode never allows editing, so all actions stay disabled there, and so do they
        ' when nothing is selected.
        If IsSelectMode OrElse AdvTree1.SelectedNode Is Nothing Then
            biRename.Enabled = False
            biRemove.Enabled = False
            biLaunch.Enabled = False
            biOpenFolder.Enabled = False
        Else
            biRename.Enabled = True
            biRemove.Enabled = True

            If AdvTree1.SelectedNode.Tag = "File" Then
                ' A shortcut whose target is missing can still be renamed or removed but not
                ' launched.
                If AdvTree1.SelectedNode.Cells(5).Text <> strPathUnavailable Then
                    biLaunch.Enabled = True
                Else
                    biLaunch.Enabled = False
                End If

                biOpenFolder.Enabled = False
            Else
                ' Folders can be opened in the shell but not launched; Open folder is never
                ' enabled for shortcuts.
                biLaunch.Enabled = False
                biOpenFolder.Enabled = True
            End If
        End If
    End Sub
End Class
