Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents tabSource As System.Windows.Forms.TabPage
    Friend WithEvents tabPreview As System.Windows.Forms.TabPage
    Friend WithEvents rtbMain As System.Windows.Forms.RichTextBox
    Friend WithEvents brwPreview As AxSHDocVw.AxWebBrowser
    Friend WithEvents tabctrlMain As System.Windows.Forms.TabControl
    Friend WithEvents imglstTabList As System.Windows.Forms.ImageList
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents mnuUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWebsite As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuCut = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuPaste = New System.Windows.Forms.MenuItem
        Me.mnuUndo = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.mnuWebsite = New System.Windows.Forms.MenuItem
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.tabctrlMain = New System.Windows.Forms.TabControl
        Me.tabSource = New System.Windows.Forms.TabPage
        Me.rtbMain = New System.Windows.Forms.RichTextBox
        Me.tabPreview = New System.Windows.Forms.TabPage
        Me.brwPreview = New AxSHDocVw.AxWebBrowser
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.imglstTabList = New System.Windows.Forms.ImageList(Me.components)
        Me.tabctrlMain.SuspendLayout()
        Me.tabSource.SuspendLayout()
        Me.tabPreview.SuspendLayout()
        CType(Me.brwPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 395)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(640, 22)
        Me.StatusBar.TabIndex = 1
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuNew.Text = "&New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuOpen.Text = "&Open"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 2
        Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuSave.Text = "&Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 3
        Me.mnuSaveAs.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftS
        Me.mnuSaveAs.Text = "Save &As"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 4
        Me.mnuExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuUndo})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuCut
        '
        Me.mnuCut.Index = 0
        Me.mnuCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuCut.Text = "C&ut"
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 1
        Me.mnuCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuCopy.Text = "C&opy"
        '
        'mnuPaste
        '
        Me.mnuPaste.Index = 2
        Me.mnuPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuPaste.Text = "&Paste"
        '
        'mnuUndo
        '
        Me.mnuUndo.Index = 3
        Me.mnuUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.mnuUndo.Text = "&Undo"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout, Me.mnuWebsite})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Text = "&About"
        '
        'mnuWebsite
        '
        Me.mnuWebsite.Index = 1
        Me.mnuWebsite.Text = "&Website"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Title = "Save File"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "html"
        Me.OpenFileDialog.Filter = "Web Files (*.html,*.htm,*.php)|*.htm*;*.php*"
        Me.OpenFileDialog.Title = "Open File"
        '
        'tabctrlMain
        '
        Me.tabctrlMain.Controls.Add(Me.tabSource)
        Me.tabctrlMain.Controls.Add(Me.tabPreview)
        Me.tabctrlMain.ImageList = Me.ImageList
        Me.tabctrlMain.Location = New System.Drawing.Point(0, 0)
        Me.tabctrlMain.Name = "tabctrlMain"
        Me.tabctrlMain.SelectedIndex = 0
        Me.tabctrlMain.Size = New System.Drawing.Size(560, 344)
        Me.tabctrlMain.TabIndex = 2
        '
        'tabSource
        '
        Me.tabSource.Controls.Add(Me.rtbMain)
        Me.tabSource.ImageIndex = 7
        Me.tabSource.Location = New System.Drawing.Point(4, 23)
        Me.tabSource.Name = "tabSource"
        Me.tabSource.Size = New System.Drawing.Size(552, 317)
        Me.tabSource.TabIndex = 0
        Me.tabSource.Text = "Source Code"
        '
        'rtbMain
        '
        Me.rtbMain.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMain.Location = New System.Drawing.Point(0, 0)
        Me.rtbMain.Name = "rtbMain"
        Me.rtbMain.Size = New System.Drawing.Size(456, 272)
        Me.rtbMain.TabIndex = 8
        Me.rtbMain.Text = ""
        Me.rtbMain.WordWrap = False
        '
        'tabPreview
        '
        Me.tabPreview.Controls.Add(Me.brwPreview)
        Me.tabPreview.ImageIndex = 9
        Me.tabPreview.Location = New System.Drawing.Point(4, 23)
        Me.tabPreview.Name = "tabPreview"
        Me.tabPreview.Size = New System.Drawing.Size(552, 317)
        Me.tabPreview.TabIndex = 1
        Me.tabPreview.Text = "Preview Page"
        '
        'brwPreview
        '
        Me.brwPreview.ContainingControl = Me
        Me.brwPreview.Enabled = True
        Me.brwPreview.Location = New System.Drawing.Point(0, 0)
        Me.brwPreview.OcxState = CType(resources.GetObject("brwPreview.OcxState"), System.Windows.Forms.AxHost.State)
        Me.brwPreview.Size = New System.Drawing.Size(328, 176)
        Me.brwPreview.TabIndex = 0
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'imglstTabList
        '
        Me.imglstTabList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstTabList.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(640, 417)
        Me.Controls.Add(Me.tabctrlMain)
        Me.Controls.Add(Me.StatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Name = "frmMain"
        Me.Text = "WebWriter v1.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tabctrlMain.ResumeLayout(False)
        Me.tabSource.ResumeLayout(False)
        Me.tabPreview.ResumeLayout(False)
        CType(Me.brwPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
