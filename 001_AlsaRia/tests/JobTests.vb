' The jobs of ../shared/JOBS.md, each driven through frmMain as a user drives it. Part.vb gives
' what differs between the two programs.
Partial Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own empty folder under the temp path, because the GUID makes the name
    ''' unique; the constructor creates it and Dispose removes it.
    ''' </summary>
    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "AlsaRia" & Guid.NewGuid().ToString("N"))
    Private ReadOnly form As New frmMain()

    Public Sub New()
        IO.Directory.CreateDirectory(folder)
        form.Show()
        ' Lets the form finish showing before a test reads its state; the tests that call it later
        ' do so for the same reason after a click or focus change.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' The check is needed because SaveFailureShowsTheMessageAndExits deletes the folder
        ' itself.
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
    End Sub

    ' Expands the tree from "\" down to path, as clicks on the expand signs do, and selects it.
    Private Function Open(path As String) As TreeNode
        Dim node As TreeNode = form.tvFiles.Nodes(0)
        node.Expand()
        ' Only "/" separates names, so "/tmp/x" walks "tmp" and then "x" under the root. Each node
        ' is expanded before its children are searched, and Single throws if there is no matching
        ' child or more than one.
        For Each name In path.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node = node.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = name)
            node.Expand()
        Next
        form.tvFiles.SelectedNode = node
        Return node
    End Function

    ' Runs act, answering the first message box it shows with answer; gives back that box's
    ' button captions, or Nothing when no box was shown.
    Private Function Answering(answer As DialogResult, act As Action) As String
        Dim seen As String = Nothing
        ' The box is modal, so act blocks until it closes. This timer still ticks inside the box's
        ' message loop every 100 ms.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' The first open form other than the main one is taken as
                                       ' the box. Its control captions are joined, e.g. "Yes,No",
                                       ' and setting DialogResult closes it. Stopping the timer
                                       ' means later boxes go unanswered.
                                       For Each box As Form In Application.OpenForms
                                           If box IsNot form Then
                                               seen = String.Join(",", box.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                                               box.DialogResult = answer
                                               timer.Stop()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            act()
        End Using
        ' This stays Nothing if act returns before any tick finds a box.
        Return seen
    End Function

    Private Sub Save(name As String)
        ' The first click switches to naming and the second one saves, as NameThenBack shows the
        ' caption turning from "Name" to "Save".
        form.MenuItemName.PerformClick()
        form.txtName.Text = name
        form.MenuItemName.PerformClick()
    End Sub

    <Fact>
    Public Sub Start()
        Assert.Equal(Part.Title, form.Text)
        Dim root = form.tvFiles.Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal("\", root.Text)
        Assert.Same(root, form.tvFiles.SelectedNode)
        Assert.Equal(1, root.Nodes.Count)
        Assert.Equal("\", form.txtName.Text)
        Assert.False(form.txtName.Enabled)
        Assert.Equal("Name", form.MenuItemName.Text)
        Assert.Equal("Cancel", form.MenuItemCancel.Text)
    End Sub

    <Fact>
    Public Sub BrowseListsSubfoldersSortedAndRereadsTheDisk()
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "b"))
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "a"))
        IO.File.WriteAllText(IO.Path.Combine(folder, "file.txt"), "")
        Dim node = Open(folder)
        Assert.Equal({"a", "b"}, node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        ' Even the empty folders a and b carry one child node each, so their expand signs show
        ' before they are read.
        Assert.All(node.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.Equal(1, n.Nodes.Count))
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "c"))
        ' Collapsing and expanding again reads the folder anew, so c, made after the first read,
        ' appears.
        node.Collapse()
        node.Expand()
        Assert.Equal({"a", "b", "c"}, node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub BrowseShowsTheErrorOfAFolderThatCannotBeRead()
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "gone"))
        ' The node is taken while "gone" still exists. Expanding it after the delete must show a
        ' box with only "OK" and leave the node empty.
        Dim node = Open(folder).Nodes(0)
        IO.Directory.Delete(IO.Path.Combine(folder, "gone"))
        Assert.Equal("OK", Answering(DialogResult.OK, AddressOf node.Expand))
        Assert.Empty(node.Nodes)
    End Sub

    <Fact>
    Public Sub SelectShowsThePathAndTheTreeResetsBrowseMode()
        Open(folder)
        ' For "/tmp/x" this is "\tmp\x\": forward slashes become backslashes, and a trailing
        ' backslash is added.
        Dim path = folder.Replace("/", "\") & "\"
        Assert.Equal(path, form.txtName.Text)
        form.MenuItemName.PerformClick()
        ' Focusing the tree while naming must return the form to browse mode and restore the path.
        form.tvFiles.Focus()
        Application.DoEvents()
        Assert.Equal("Name", form.MenuItemName.Text)
        Assert.False(form.txtName.Enabled)
        Assert.Equal(path, form.txtName.Text)
    End Sub

    <Fact>
    Public Sub NameThenBack()
        form.MenuItemName.PerformClick()
        Assert.Equal("", form.txtName.Text)
        Assert.True(form.txtName.Enabled)
        Assert.Equal("Save", form.MenuItemName.Text)
        Assert.Equal("Back", form.MenuItemCancel.Text)
        form.MenuItemCancel.PerformClick()
        Assert.False(form.txtName.Enabled)
        Assert.Equal("Name", form.MenuItemName.Text)
        Assert.Equal("Cancel", form.MenuItemCancel.Text)
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub SaveCopiesTheTemplateAndExits()
        Open(folder)
        ' Nothing means the save showed no box at all.
        Assert.Null(Answering(DialogResult.OK, Sub() Save("Book")))
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Part.Template)),
                     IO.File.ReadAllBytes(IO.Path.Combine(folder, "Book" & Part.Extension)))
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub SaveOverAnExistingFileAsksFirst()
        Dim file = IO.Path.Combine(folder, "Book" & Part.Extension)
        IO.File.WriteAllText(file, "old")
        Open(folder)
        ' Answering No to the overwrite question keeps the old content, yet the form still closes.
        Assert.Equal("Yes,No", Answering(DialogResult.No, Sub() Save("Book")))
        Assert.Equal("old", IO.File.ReadAllText(file))
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub SaveFailureShowsTheMessageAndExits()
        Open(folder)
        ' Saving into the removed folder fails, which must show a box with only "OK" and then hide
        ' the form.
        IO.Directory.Delete(folder)
        Assert.Equal("OK", Answering(DialogResult.OK, Sub() Save("Book")))
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub CancelExits()
        form.MenuItemCancel.PerformClick()
        Assert.False(form.Visible)
    End Sub
End Class
