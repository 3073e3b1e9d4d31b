''' <summary>
''' Lets the user pick a folder in a tree of the device's folders, type a name, and then creates a
''' new .xls file there. The file is a copy of Empty.xls from the application's own folder, and
''' pxl.exe is started on it before the application exits. The tree is filled lazily: each folder
''' node gets an empty placeholder child so it shows an expand button, and BeforeExpand swaps the
''' placeholders for the real subfolders. The form's mode lives only in the menu captions, browsing
''' (Cancel/Name) or naming (Back/Save), and the menu handlers branch on those captions and switch
''' them.
''' </summary>
Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' These are image list indexes: folders show the closed image normally and the open image when
    ''' selected, and BeforeExpand skips any node whose image is icoFile.
    ''' </summary>
    Private Const icoOpen = 0
    Private Const icoClose = 1
    Private Const icoFile = 2

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim node As New TreeNode()
        Try
            node.ImageIndex = icoClose
            node.SelectedImageIndex = icoOpen
            ' The root's text is "\", so a child's FullPath starts with a doubled separator, for
            ' example "\\Temp".
            node.Text = "\"
            tvFiles.Nodes.Add(node)
            ' This placeholder child only gives the root an expand button, and BeforeExpand clears
            ' it.
            node.Nodes.Add("")
            tvFiles.SelectedNode = node
        Catch ex As Exception
            MessageBox.Show("Unable to create new Excel document.", "Office Mobile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try

    End Sub


    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        If MenuItemCancel.Text = "Cancel" Then
            Application.Exit()
        End If
        ' Back returns to browsing mode, the same state that tvFiles_GotFocus sets.
        If MenuItemCancel.Text = "Back" Then
            tvFiles.Enabled = True
            lblSaveAs.Enabled = False
            txtName.Enabled = False
            MenuItemCancel.Text = "Cancel"
            MenuItemName.Text = "Name"
            tvFiles.Focus()
        End If
    End Sub

    Private Sub MenuItemName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemName.Click
        ' Save is checked before Name, so the tap that switches the caption to "Save" does not
        ' also save.
        If MenuItemName.Text = "Save" Then
            Try
                Dim FileName As String
                ' For the node "\\Temp" and the name "Book", the trim gives "Temp" and the result
                ' is "\Temp\Book.xls". For the root, the result is "\\Book.xls", which the loop
                ' below collapses to "\Book.xls".
                FileName = "\" & tvFiles.SelectedNode.FullPath.Trim("\"c) & "\" & txtName.Text & ".xls"
                ' One Replace pass can leave doubles behind, because "\\\" becomes "\\", so the
                ' loop repeats until no double separator remains.
                Do While FileName.IndexOf("\\") <> -1
                    FileName = FileName.Replace("\\", "\")
                Loop
                Dim AppPath As String
                AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
                If System.IO.File.Exists(FileName) Then
                    If MessageBox.Show("A file with this name already exists - do you wish to overwrite?", "Office Mobile", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        ' Answering No exits the whole application without creating a file.
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                System.IO.File.Copy(AppPath + "\Empty.xls", FileName, True)
                Process.Start("pxl.exe", """" & FileName & """")
            Catch ex As Exception
                MessageBox.Show("Unable to create new Excel document.", "Office Mobile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
            ' The application exits after a save attempt, whether the copy succeeded or failed.
            Application.Exit()
        End If
        If MenuItemName.Text = "Name" Then
            ' The field is cleared here because selection handlers had filled it with the folder
            ' path.
            txtName.Text = ""
            MenuItemCancel.Text = "Back"
            lblSaveAs.Enabled = True
            txtName.Enabled = True
            MenuItemName.Text = "Save"
            txtName.Focus()
        End If
    End Sub

    Private Sub tvFiles_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFiles.AfterSelect
        Dim str As String
        ' For "\\Temp" this builds "\\\Temp\", which the loop reduces to "\Temp\".
        str = "\" & e.Node.FullPath & "\"
        Do While str.IndexOf("\\") <> -1
            str = str.Replace("\\", "\")
        Loop
        txtName.Text = str
    End Sub

    Private Sub tvFiles_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvFiles.BeforeExpand
        If e.Node.ImageIndex = icoFile Then Exit Sub
        Try
            ' Clearing removes the placeholder and any earlier listing, so each expansion reloads
            ' the folder. A folder with no subfolders ends up childless and loses its expand
            ' button.
            e.Node.Nodes.Clear()
            displayChildNodes(e.Node)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = icoClose
            e.Node.SelectedImageIndex = icoOpen
        End If
    End Sub


    Private Sub displayChildNodes(ByVal parentNode As TreeNode)
        Dim dir As IO.DirectoryInfo
        ' stripExtraSlash turns "\\Temp" into "\Temp", while the root "\" is kept as it is.
        Dim dirInfo As New IO.DirectoryInfo(stripExtraSlash(parentNode.FullPath))
        Dim sortList As ArrayList
        Dim s As String
        Dim newDir As TreeNode
        Try
            ' Use an ArrayList for sorting.
            sortList = New ArrayList
            ' Iterate through the directories.
            For Each dir In dirInfo.GetDirectories()
                ' Add the directory name to the ArrayList.
                sortList.Add(dir.Name)
            Next
            ' Sort the ArrayList.
            sortList.Sort()
            ' put the directories in the treeview.
            For Each s In sortList
                newDir = New TreeNode()
                newDir.Text = s
                newDir.ImageIndex = icoClose
                newDir.SelectedImageIndex = icoOpen
                parentNode.Nodes.Add(newDir)
                ' Each subfolder gets a placeholder so it can be expanded before its contents are
                ' read.
                newDir.Nodes.Add("")
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Function stripExtraSlash(ByVal str As String) As String
        ' This removes at most one leading backslash, and only when the string is longer than one
        ' character.
        If str.Length > 1 And Mid(str, 1, 1) = "\" Then
            Return Mid(str, 2, str.Length - 1)
        Else
            Return str
        End If
    End Function

    Private Sub tvFiles_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFiles.GotFocus
        ' Focusing the tree always resets the form to browsing mode and shows the selected
        ' folder's path.
        tvFiles.Enabled = True
        lblSaveAs.Enabled = False
        txtName.Enabled = False
        MenuItemCancel.Text = "Cancel"
        MenuItemName.Text = "Name"
        Dim str As String
        str = "\" & tvFiles.SelectedNode.FullPath & "\"
        Do While str.IndexOf("\\") <> -1
            str = str.Replace("\\", "\")
        Loop
        txtName.Text = str
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        tvFiles.Width = Me.ClientSize.Width - 6
        ' This reserves 36 pixels under the tree: a 3-pixel gap, a 30-pixel row for the name
        ' field, and another 3-pixel gap.
        tvFiles.Height = Me.ClientSize.Height - 3 - 30 - 3
        txtName.Top = tvFiles.Bottom + 3
        lblSaveAs.Top = tvFiles.Bottom + 5
        txtName.Left = lblSaveAs.Right + 3
        ' The name field fills the width left after the label and three 3-pixel gaps.
        txtName.Width = Me.ClientSize.Width - lblSaveAs.Width - 3 - 3 - 3
    End Sub


    Public Shared Sub Main()
        Application.Run(New frmMain())
    End Sub


End Class
