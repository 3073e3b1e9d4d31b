<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.MenuItemName = New System.Windows.Forms.MenuItem
        Me.MenuItemCancel = New System.Windows.Forms.MenuItem
        Me.lblSaveAs = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.tvFiles = New System.Windows.Forms.TreeView
        Me.ImageListFolders = New System.Windows.Forms.ImageList
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.Add(Me.MenuItemName)
        Me.MainMenu.MenuItems.Add(Me.MenuItemCancel)
        '
        'MenuItemName
        '
        Me.MenuItemName.Text = "Name"
        '
        'MenuItemCancel
        '
        Me.MenuItemCancel.Text = "Cancel"
        '
        'lblSaveAs
        '
        Me.lblSaveAs.Enabled = False
        Me.lblSaveAs.Location = New System.Drawing.Point(3, 155)
        Me.lblSaveAs.Name = "lblSaveAs"
        Me.lblSaveAs.Size = New System.Drawing.Size(74, 30)
        Me.lblSaveAs.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(75, 153)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(242, 30)
        Me.txtName.TabIndex = 4
        '
        'tvFiles
        '
        Me.tvFiles.ImageIndex = 0
        Me.tvFiles.ImageList = Me.ImageListFolders
        Me.tvFiles.Location = New System.Drawing.Point(0, 3)
        Me.tvFiles.Name = "tvFiles"
        Me.tvFiles.SelectedImageIndex = 0
        Me.tvFiles.Size = New System.Drawing.Size(317, 144)
        Me.tvFiles.TabIndex = 12
        '
        'ImageListFolders
        '
        Me.ImageListFolders.Images.Clear()
        Me.ImageListFolders.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Icon))
        Me.ImageListFolders.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Icon))
        Me.ImageListFolders.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Icon))
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(131.0!, 131.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(320, 186)
        Me.Controls.Add(Me.tvFiles)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblSaveAs)
        Me.Menu = Me.MainMenu
        Me.Name = "frmMain"
        Me.Text = "New Word Document (.doc)"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemName As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCancel As System.Windows.Forms.MenuItem
    Friend WithEvents lblSaveAs As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents tvFiles As System.Windows.Forms.TreeView
    Friend WithEvents ImageListFolders As System.Windows.Forms.ImageList
End Class
