Imports System.IO
Imports System.Reflection
Imports DevComponents.AdvTree
Imports W10MPCL

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's jobs, each through frmMain as the program shows it, on Start menus made
''' in a temporary folder. No test closes frmMain or clicks a shortcut in selection mode: the
''' code's End would end the test run.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    ''' <summary>
    ''' The Available column's text for a flagged node in the default language. Cells(5) is compared
    ''' against it.
    ''' </summary>
    Private Const Unavailable As String = "可用性错误(Path unavailable)"
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own fresh folder tree, which
    ''' Dispose deletes.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "smm" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The tests expect the program to list this folder as the All Users menu and CU as the Current
    ''' User menu, through the variables the constructor sets.
    ''' </summary>
    Private ReadOnly AU As String = Path.Combine(Root, "pd", "Microsoft", "Windows", "Start Menu", "Programs")
    Private ReadOnly CU As String = Path.Combine(Root, "cu", "Microsoft", "Windows", "Start Menu", "Programs")
    Private Main As frmMain

    Public Sub New()
        ' Set before any frmMain is made, because the program reads the menu locations when the
        ' form loads.
        Environment.SetEnvironmentVariable("ProgramData", Path.Combine(Root, "pd"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "cu"))
        ' Temp points into Root, so files the program writes there stay inside the test folder.
        ' The selection-mode test checks for one.
        Environment.SetEnvironmentVariable("Temp", Root)
        ' Registered is shared state: without it, the form's registration check shows a message
        ' box.
        RegisterPWDOK.Registered = True
        ' IsSelectMode is module state shared by all tests, and one test sets it True, so each
        ' test resets it here.
        IsSelectMode = False
        ' Good targets the test assembly, which exists, with quoted arguments; Broken targets a
        ' missing file; NoTarget has no LinkInfo; Mine targets a folder.
        Lnk(Path.Combine(AU, "Good.lnk"), GetType(frmMainTests).Assembly.Location, "-x ""a b""")
        Lnk(Path.Combine(AU, "Tools", "Broken.lnk"), Path.Combine(Root, "gone.exe"), "")
        Lnk(Path.Combine(AU, "NoTarget.lnk"), Nothing, "")
        Lnk(Path.Combine(CU, "Mine.lnk"), Root, "")
        ' Empty and OnlyText hold no shortcut, while Startup is empty too but must not be flagged.
        ' Note.txt must not be listed, and Web.appref-ms counts as an item.
        Directory.CreateDirectory(Path.Combine(AU, "Empty"))
        Directory.CreateDirectory(Path.Combine(AU, "Startup"))
        Directory.CreateDirectory(Path.Combine(AU, "OnlyText"))
        File.WriteAllText(Path.Combine(AU, "OnlyText", "a.txt"), "")
        File.WriteAllText(Path.Combine(AU, "Note.txt"), "")
        File.WriteAllText(Path.Combine(AU, "Web.appref-ms"), "[Reference]" & vbLf & "Url=http://localhost/app")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Hide, not Close: closing frmMain runs End, which would stop the test run.
        Main?.Hide()
        Directory.Delete(Root, True)
    End Sub

    ''' <summary>Writes a Shell Link file: an ID list, the target in LinkInfo (none for Nothing), a name and the arguments.</summary>
    Private Shared Sub Lnk(file As String, target As String, args As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using w As New BinaryWriter(IO.File.Create(file))
            ' Header size, then the Shell Link CLSID, then the link flags: 0x1 ID list, 0x4 name,
            ' 0x20 arguments, 0x80 Unicode strings, and 0x2 LinkInfo only when there is a target.
            w.Write(&H4C)
            w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray)
            w.Write(&H1 Or &H4 Or &H20 Or &H80 Or If(target Is Nothing, 0, &H2))
            ' Pads the header out to 0x4C bytes. Size, CLSID and flags take 4 + 16 + 4 = 24 bytes,
            ' and a VB array with upper bound 0x4C - 25 has 76 - 24 = 52 elements.
            w.Write(New Byte(&H4C - 25) {})
            ' The ID list: a length of 4, then 4 zero bytes, which the reader skips.
            w.Write(CShort(4))
            w.Write(0)
            If target IsNot Nothing Then
                Dim base As Byte() = Text.Encoding.Default.GetBytes(target & vbNullChar & vbNullChar)
                ' LinkInfo fields: total size, header size 28, flags 1 (local base path), volume
                ' offset 0, base path at 28, network offset 0, and the suffix at the last null.
                ' For "abc", base is 5 bytes, so the size is 33 and the suffix offset is 32,
                ' giving an empty suffix.
                For Each value In {28 + base.Length, 28, 1, 0, 28, 0, 28 + base.Length - 1}
                    w.Write(value)
                Next
                w.Write(base)
            End If
            For Each s In {"A name", args}
                ' The counts are in characters because the Unicode flag is set. The arguments are
                ' always written, with a count of 0 when empty.
                w.Write(CShort(s.Length))
                w.Write(Text.Encoding.Unicode.GetBytes(s))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Each call makes a new form, so the tests see the menus as they stand after changing files.
    ''' </summary>
    Private Function Shown() As frmMain
        Main?.Hide()
        Main = New frmMain
        Main.Show()
        Return Main
    End Function

    ''' <summary>
    ''' Depth-first search, returning the first node with that name. Nothing for nodes means
    ''' starting at the tree's top.
    ''' </summary>
    Private Function Find(name As String, Optional nodes As NodeCollection = Nothing) As Node
        For Each nd In If(nodes, Main.AdvTree1.Nodes)
            If nd.Text = name Then Return nd
            Dim below As Node = Find(name, nd.Nodes)
            If below IsNot Nothing Then Return below
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Setting the selection raises AfterSelect, and through it SelectedIndexChanged, so the form
    ''' updates its buttons. A name not found selects nothing.
    ''' </summary>
    Private Function Pick(name As String) As Node
        Main.AdvTree1.SelectedNode = Find(name)
        Return Main.AdvTree1.SelectedNode
    End Function

    ''' <summary>Rename, Remove, Open folder and Launch: 1 where enabled.</summary>
    Private Function States() As String
        ' For example, "1101" means every button but Open folder is enabled.
        Return String.Concat({Main.biRename, Main.biRemove, Main.biOpenFolder, Main.biLaunch}.Select(Function(b) If(b.Enabled, "1", "0")))
    End Function

    ''' <summary>Runs the action, clicks the button of the message box it shows and returns its text; Nothing where none showed.</summary>
    Private Function Answer(button As String, action As Action) As String
        Dim text As String = Nothing
        ' The timer ticks on the UI thread while the message box's modal loop runs, so it can find
        ' the box. It relies on the type and private field names of Mono's message box form.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
                               If box Is Nothing Then Return
                               t.Stop()
                               text = box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                               box.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
                           End Sub
        t.Start()
        action()
        ' Stopped again in case no box appeared, so that a later box is not clicked by this timer.
        t.Stop()
        Return text
    End Function

    ''' <summary>Types the name into the in-place editor and ends the edit.</summary>
    Private Shared Sub Edit(nd As Node, name As String)
        ' During a label edit the TreeView holds a TextBox as its editor. EndEdit(False) commits
        ' the text and raises AfterLabelEdit.
        nd.TreeNode.TreeView.Controls.OfType(Of TextBox).First.Text = name
        nd.TreeNode.EndEdit(False)
    End Sub

    Private Shared Sub Raise(tree As TreeView, method As String, e As EventArgs)
        ' Calls the protected On... method by reflection to simulate input without a real mouse.
        tree.GetType.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {e})
    End Sub

    <Fact>
    Public Sub Start_titles_fills_counts_and_closes_the_splash()
        Shown()
        Dim v As Version = GetType(frmMain).Assembly.GetName.Version
        Assert.Equal(AppTitle & " V" & v.Major & "." & v.Minor, Main.Text)
        Assert.Empty(Application.OpenForms.OfType(Of frmInitializing))
        ' One top node for All Users and one for Current User.
        Assert.Equal(2, Main.AdvTree1.Nodes.Count)
        ' Five items, one each for Good, Broken, NoTarget, Mine and Web.
        Assert.Equal("可用项目(Available items): 5", Main.liStatus.Text)
    End Sub

    <Fact>
    Public Sub List_all_users_then_current_user_with_path_target_arguments_and_flags()
        Shown()
        Dim users As New List(Of String)
        For Each top In Main.AdvTree1.Nodes
            ' Cells are name, path, target, arguments, user and availability, so cell 4 is the
            ' user.
            users.Add(top.Cells(4).Text)
        Next
        Assert.Equal({"所有用户(All Users)", "当前用户(Current User)"}, users)
        Dim good As Node = Find("Good")
        Assert.Equal({Path.Combine(AU, "Good.lnk"), GetType(frmMainTests).Assembly.Location, "-x ""a b""", "所有用户(All Users)", ""}, good.Cells.Skip(1).Select(Function(c) c.Text))
        Assert.Equal("File", good.Tag)
        Assert.Equal("Folder", Find("Tools").Tag)
        Assert.Null(Find("Note"))
        Assert.Equal(Color.Red, Find("Broken").Style.TextColor)
    End Sub

    <Fact>
    Public Sub Flags_missing_targets_and_folders_without_shortcuts_but_not_Startup_appref_ms_or_empty_targets()
        Shown()
        For Each name In {"Broken", "Empty", "OnlyText"}
            ' Broken's target is missing, while Empty and OnlyText hold no shortcut.
            Assert.Equal(Unavailable, Find(name).Cells(5).Text)
        Next
        ' Startup stays unflagged though empty, Web is an appref-ms file, and NoTarget has an
        ' empty target.
        For Each name In {"Good", "Tools", "Startup", "Web", "NoTarget", "Mine"}
            Assert.Equal("", Find(name).Cells(5).Text)
        Next
    End Sub

    <Fact>
    Public Sub Rename_keeps_the_extension_and_the_node_keeps_the_new_path()
        Shown()
        Dim good As Node = Pick("Good")
        Main.biRename.PerformClick()
        Edit(good, "Better")
        Assert.True(File.Exists(Path.Combine(AU, "Better.lnk")))
        Assert.False(File.Exists(Path.Combine(AU, "Good.lnk")))
        Assert.True(File.Exists(good.Cells(1).Text))

        Dim tools As Node = Pick("Tools")
        Main.biRename.PerformClick()
        Edit(tools, "Utils")
        Assert.True(Directory.Exists(Path.Combine(AU, "Utils")))
        Assert.True(Directory.Exists(tools.Cells(1).Text))
        ' Renaming the folder must also update the path cells of the nodes below it.
        Assert.True(File.Exists(Find("Broken").Cells(1).Text))

        ' A name that is taken: the shortcut stays, the node gets its name back and the error shows.
        Pick("Better")
        Main.biRename.PerformClick()
        ' NoTarget.lnk already exists in the same folder, so the rename collides.
        Assert.NotNull(Answer("OK", Sub() Edit(good, "NoTarget")))
        Assert.Equal("Better", good.Text)
        Assert.True(File.Exists(good.Cells(1).Text))
    End Sub

    <Fact>
    Public Sub Remove_deletes_the_shortcut_or_folder_and_recounts()
        Shown()
        Pick("Good")
        ' The trailing space is part of the prompt's text.
        Assert.Equal("确定要删除该快捷方式？ ", Answer("Yes", AddressOf Main.biRemove.PerformClick))
        Assert.False(File.Exists(Path.Combine(AU, "Good.lnk")))
        Assert.Null(Find("Good"))
        Pick("Tools")
        Answer("Yes", AddressOf Main.biRemove.PerformClick)
        Assert.False(Directory.Exists(Path.Combine(AU, "Tools")))
        ' Five items, less Good, less Tools with Broken inside it, leaves 3.
        Assert.Equal("可用项目(Available items): 3", Main.liStatus.Text)
    End Sub

    <Fact>
    Public Sub Remove_keeps_the_node_on_No_and_when_the_delete_fails()
        Shown()
        Pick("Good")
        Answer("No", AddressOf Main.biRemove.PerformClick)
        Assert.True(File.Exists(Path.Combine(AU, "Good.lnk")))
        Assert.NotNull(Find("Good"))
        ' The file is removed first, so the program's delete finds nothing and fails, and the node
        ' must stay.
        File.Delete(Path.Combine(AU, "Tools", "Broken.lnk"))
        Pick("Broken")
        Answer("Yes", AddressOf Main.biRemove.PerformClick)
        Assert.NotNull(Find("Broken"))
    End Sub

    <Fact>
    Public Sub Launch_hands_the_shortcut_path_to_the_shell()
        Shown()
        ' Mono's shell runs an executable file itself: the shortcut becomes a script that says its path.
        Dim good As String = Path.Combine(AU, "Good.lnk")
        Dim said As String = Path.Combine(Root, "launched")
        ' $0 is the path the script was started by, so the file records what the shell was handed.
        File.WriteAllText(good, "#!/bin/sh" & vbLf & "echo ""$0"" > """ & said & """" & vbLf)
        Process.Start("chmod", "+x """ & good & """").WaitForExit()
        Pick("Good")
        Main.biLaunch.PerformClick()
        ' Waits up to 50 × 100 ms = 5 s for the script to write.
        For i As Integer = 1 To 50
            If File.Exists(said) AndAlso File.ReadAllText(said) <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(good, File.ReadAllText(said).Trim)
    End Sub

    <Fact>
    Public Sub Open_folder_location_hands_the_folder_to_the_shell()
        Shown()
        Pick("Tools")
        ' No program opens a folder under Mono: the shell's refusal comes back in a message box.
        Assert.NotNull(Answer("OK", AddressOf Main.biOpenFolder.PerformClick))
    End Sub

    <Fact>
    Public Sub Expand_all_expands_and_collapses_the_whole_tree()
        Shown()
        Main.cbiExpandAll.Checked = True
        Assert.True(Find("Programs").TreeNode.IsExpanded AndAlso Find("Tools").TreeNode.IsExpanded)
        Main.cbiExpandAll.Checked = False
        Assert.False(Find("Programs").TreeNode.IsExpanded OrElse Find("Tools").TreeNode.IsExpanded)
    End Sub

    <Fact>
    Public Sub Context_menu_selects_the_node_and_offers_the_buttons_jobs()
        Shown()
        ' Expanded first so that Broken's row has screen bounds to click in.
        Main.cbiExpandAll.Checked = True
        Dim broken As Node = Find("Broken")
        Dim row As Rectangle = broken.TreeNode.Bounds
        Raise(broken.TreeNode.TreeView, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, row.X + 1, row.Y + 1, 0))
        Assert.Same(broken, Main.AdvTree1.SelectedNode)
        Dim menu As ContextMenuStrip = Main.AdvTree1.ContextMenuStrip
        menu.Show(Main.AdvTree1, Point.Empty)
        ' Open folder is not offered. Launch is disabled because Broken's target is missing.
        Assert.Equal({Main.biRemove.Text, Main.biRename.Text, Main.biLaunch.Text}, menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        Assert.Equal({True, True, False}, menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Enabled))
        ' The first entry is Remove, so Yes deletes Broken's shortcut.
        Answer("Yes", AddressOf menu.Items(0).PerformClick)
        Assert.False(File.Exists(Path.Combine(AU, "Tools", "Broken.lnk")))
    End Sub

    <Fact>
    Public Sub Button_states_follow_the_selection()
        Shown()
        ' With nothing selected, all four are off. A folder allows rename, remove and open folder;
        ' a shortcut with a live target allows launch instead; a broken one allows only rename and
        ' remove.
        Assert.Equal("0000", States())
        Pick("Tools")
        Assert.Equal("1110", States())
        Pick("Good")
        Assert.Equal("1101", States())
        Pick("Broken")
        Assert.Equal("1100", States())
        ' With both menus gone, a new form must disable the panel of actions.
        Directory.Delete(Path.Combine(Root, "pd"), True)
        Directory.Delete(Path.Combine(Root, "cu"), True)
        Shown()
        Assert.False(Main.ipStartMenu.Enabled)
    End Sub

    <Fact>
    Public Sub Selection_mode_expands_all_turns_actions_off_and_ignores_folders()
        ' Reset by the next test's constructor.
        IsSelectMode = True
        Shown()
        Assert.True(Find("Tools").TreeNode.IsExpanded)
        Pick("Good")
        Assert.Equal("0000", States())
        ' A shortcut's click would end the program, and the test run with it.
        Dim tools As Node = Pick("Tools")
        Raise(tools.TreeNode.TreeView, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tools.TreeNode, MouseButtons.Left, 1, 0, 0))
        ' Temp points at Root, so this checks that the folder click left no such file there.
        Assert.False(File.Exists(Path.Combine(Root, "ITeMCreateTaskArg.ini")))
    End Sub

    <Fact>
    Public Sub Language_English_replaces_the_built_in_texts()
        ' The settings file sits beside the program and is shared by all tests, so Finally deletes
        ' it to give the others the default language.
        File.WriteAllText(MultiLanguage.SettingsFile, "[Settings]" & vbLf & "Language=English")
        Try
            Shown()
            Assert.StartsWith("Start Menu Manager V", Main.Text)
            Assert.Equal({"Name", "User", "Available", "Rename", "Remove", "Launch", "Open folder location", "Expand all"},
                         {Main.chName.Text, Main.chUser.Text, Main.chAvailable.Text, Main.biRename.Text, Main.biRemove.Text, Main.biLaunch.Text, Main.biOpenFolder.Text, Main.cbiExpandAll.Text})
            Assert.Equal({"Current User", "Path unavailable"}, {Find("Mine").Cells(4).Text, Find("Broken").Cells(5).Text})
            Assert.Equal("Available items: 5", Main.liStatus.Text)
            Pick("Good")
            Assert.Equal("Are you sure you want to delete this shortcut? ", Answer("No", AddressOf Main.biRemove.PerformClick))
        Finally
            File.Delete(MultiLanguage.SettingsFile)
        End Try
    End Sub
End Class
