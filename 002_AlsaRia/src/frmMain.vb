''' <summary>
''' A Windows Forms screen that lets the user pick a folder from a tree that loads as it is
''' expanded, type a name, and create a new .doc. It creates the file by copying Empty.doc from the
''' program's own folder and then starting pword.exe on the copy. The tree starts as a root "\" node
''' with a blank placeholder child, and each expand replaces a node's children with its sorted
''' subfolders. The two menu items' texts ("Cancel"/"Name" while browsing, "Back"/"Save" while
''' naming) act as the form's state, so every handler that switches mode must set both texts
''' together.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Indices into the tree's image list: folders show icoClose unselected and icoOpen selected,
    ''' and nodes with icoFile are skipped on expand.
    ''' </summary>
    Private Const icoOpen As Integer = 0
    Private Const icoClose As Integer = 1
    Private Const icoFile As Integer = 2

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain())
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tn As TreeNode = New TreeNode
        Try
            tn.ImageIndex = icoClose
            tn.SelectedImageIndex = icoOpen
            tn.Text = "\"
            tvFiles.Nodes.Add(tn)
            ' The blank child makes the expand sign appear, so BeforeExpand fires and loads the
            ' real folders.
            Call tn.Nodes.Add("")
            tvFiles.SelectedNode = tn
        Catch ex As Exception
            MessageBox.Show("Unable to create new Word document.", "Office Mobile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        ' The "Back" test comes after this one, so resetting the text to "Cancel" below cannot
        ' also quit on the same click.
        If MenuItemCancel.Text = "Cancel" Then
            Application.Exit()
        End If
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
        If MenuItemName.Text = "Save" Then
            Try
                ' With the root's text "\" and the tree separator "\", a child's FullPath is
                ' "\\Temp"; trimming gives "Temp" and the result is "\Temp\name.doc". For the root
                ' itself it gives "\\name.doc", which the loop reduces to "\name.doc".
                Dim strFile As String = "\" & tvFiles.SelectedNode.FullPath.Trim("\"c) & "\" & txtName.Text & ".doc"
                ' One Replace pass turns "\\\" into "\\", so it repeats until no doubled separator
                ' remains.
                Do While strFile.IndexOf("\\") <> -1
                    strFile = strFile.Replace("\\", "\")
                Loop
                Dim strSource As String = System.IO.Path.GetDirectoryName( _
                System.Reflection.Assembly.GetExecutingAssembly().Location)
                If System.IO.File.Exists(strFile) Then
                    ' Answering No quits without copying anything.
                    If MessageBox.Show("A file with this name already exists - do you wish to overwrite?", "Office Mobile", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                ' Overwrite is passed because the file is either absent or the user has just
                ' agreed to replace it.
                System.IO.File.Copy(strSource & "\Empty.doc", strFile, True)
                System.Diagnostics.Process.Start("pword.exe", """" & strFile & """")
            Catch
                MessageBox.Show("Unable to create new Word document.", "Office Mobile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
            ' Reached after success or after the error message, so the form always closes once
            ' Save is used.
            Application.Exit()
        End If
        If MenuItemName.Text = "Name" Then
            ' Naming mode clears the folder path that browsing left in the box and swaps both menu
            ' labels.
            txtName.Text = ""
            MenuItemCancel.Text = "Back"
            lblSaveAs.Enabled = True
            txtName.Enabled = True
            MenuItemName.Text = "Save"
            txtName.Focus()
        End If
    End Sub

    Private Sub tvFiles_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFiles.AfterSelect
        ' While browsing, the name box shows the selected folder; "\\Temp" becomes "\\\Temp\" and
        ' then "\Temp\".
        Dim strFolder As String = "\" & e.Node.FullPath & "\"
        Do While strFolder.IndexOf("\\") <> -1
            strFolder = strFolder.Replace("\\", "\")
        Loop
        txtName.Text = strFolder
    End Sub

    Private Sub tvFiles_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvFiles.BeforeExpand
        ' Files have no children, so there is nothing to expand.
        If e.Node.ImageIndex = icoFile Then
            Exit Sub
        End If
        ' Trap any errors that might occur as a result of a lack of access to certain files/folders that may be in the enumeration.
        Try
            ' Clearing drops the placeholder and any earlier children, so every expand re-reads
            ' the disk.
            e.Node.Nodes.Clear()
            displayChildNodes(e.Node)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
        ' If there are child nodes change the icon
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = icoClose
            e.Node.SelectedImageIndex = icoOpen
        End If
    End Sub

    Private Sub displayChildNodes(ByVal parentNode As TreeNode)
        Dim di As System.IO.DirectoryInfo
        ' A child of the root has FullPath "\\Temp", which becomes "\Temp"; the root's "\" stays
        ' as it is.
        Dim dirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(stripExtraSlash(parentNode.FullPath))
        Try
            ' Get the directory names into an ArrayList so that we can sort them.
            Dim dirs As ArrayList = New ArrayList
            For Each di In dirInfo.GetDirectories
                dirs.Add(di.Name)
            Next
            dirs.Sort() ' Get them into alpha order

            ' Run through the sorted names adding them to the TreeView.
            For Each dirname As String In dirs
                Dim tn As TreeNode = New TreeNode
                tn.Text = dirname
                tn.ImageIndex = icoClose
                tn.SelectedImageIndex = icoOpen
                parentNode.Nodes.Add(tn)
                ' Add a placeholder child node now, otherwise the plus/minus sign next to the node in the treeview won't appear.
                Call tn.Nodes.Add("")
            Next
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Function stripExtraSlash(ByVal str As String) As String
        ' To make life easy we need to remove the lead "\" from every path except the root
        If str.Length > 1 And Mid(str, 1, 1) = "\" Then
            ' Drops only the first character: "\\Temp" becomes "\Temp".
            Return Mid(str, 2, str.Length - 1)
        Else
            Return str
        End If
    End Function

    ''' <summary>
    ''' Focusing the tree returns the form to browsing mode, as Back does, and puts the selected
    ''' folder path back in the name box; Load has already set a selected node.
    ''' </summary>
    Private Sub tvFiles_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFiles.GotFocus
        tvFiles.Enabled = True
        lblSaveAs.Enabled = False
        txtName.Enabled = False
        MenuItemCancel.Text = "Cancel"
        MenuItemName.Text = "Name"
        Dim strFolder As String = "\" & tvFiles.SelectedNode.FullPath & "\"
        Do While strFolder.IndexOf("\\") <> -1
            strFolder = strFolder.Replace("\\", "\")
        Loop
        txtName.Text = strFolder
    End Sub
End Class
