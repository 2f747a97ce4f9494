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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabPatterns = New System.Windows.Forms.TabPage
        Me.sptPatterns = New System.Windows.Forms.SplitContainer
        Me.lvwUnused = New System.Windows.Forms.ListView
        Me.tvwPatterns = New System.Windows.Forms.TreeView
        Me.lvwPlaylists = New System.Windows.Forms.ListView
        Me.lvwMediaDetails = New System.Windows.Forms.ListView
        Me.tabExport = New System.Windows.Forms.TabPage
        Me.lvwExport = New System.Windows.Forms.ListView
        Me.clmPath = New System.Windows.Forms.ColumnHeader
        Me.clmArtist = New System.Windows.Forms.ColumnHeader
        Me.clmTitle = New System.Windows.Forms.ColumnHeader
        Me.clmAlbum = New System.Windows.Forms.ColumnHeader
        Me.clmGenre = New System.Windows.Forms.ColumnHeader
        Me.clmBPM = New System.Windows.Forms.ColumnHeader
        Me.clmBitrate = New System.Windows.Forms.ColumnHeader
        Me.clmLength = New System.Windows.Forms.ColumnHeader
        Me.clmKey = New System.Windows.Forms.ColumnHeader
        Me.clmGain = New System.Windows.Forms.ColumnHeader
        Me.clmComment = New System.Windows.Forms.ColumnHeader
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddPlaylists = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSearchNext = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnused = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuClearAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGenres = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTags = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFields = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnselectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpenFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.iml16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.sbrMain = New System.Windows.Forms.StatusStrip
        Me.sbrStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.sbrCancel = New System.Windows.Forms.ToolStripStatusLabel
        Me.sbrProgress = New System.Windows.Forms.ToolStripProgressBar
        Me.tabMain.SuspendLayout()
        Me.tabPatterns.SuspendLayout()
        Me.sptPatterns.Panel1.SuspendLayout()
        Me.sptPatterns.Panel2.SuspendLayout()
        Me.sptPatterns.SuspendLayout()
        Me.tabExport.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.sbrMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPatterns)
        Me.tabMain.Controls.Add(Me.tabExport)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabMain.Location = New System.Drawing.Point(0, 24)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(807, 431)
        Me.tabMain.TabIndex = 0
        '
        'tabPatterns
        '
        Me.tabPatterns.Controls.Add(Me.sptPatterns)
        Me.tabPatterns.Location = New System.Drawing.Point(4, 22)
        Me.tabPatterns.Name = "tabPatterns"
        Me.tabPatterns.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPatterns.Size = New System.Drawing.Size(799, 405)
        Me.tabPatterns.TabIndex = 0
        Me.tabPatterns.Text = "Patterns"
        Me.tabPatterns.UseVisualStyleBackColor = True
        '
        'sptPatterns
        '
        Me.sptPatterns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sptPatterns.ForeColor = System.Drawing.SystemColors.Control
        Me.sptPatterns.Location = New System.Drawing.Point(3, 3)
        Me.sptPatterns.Name = "sptPatterns"
        '
        'sptPatterns.Panel1
        '
        Me.sptPatterns.Panel1.Controls.Add(Me.lvwUnused)
        Me.sptPatterns.Panel1.Controls.Add(Me.tvwPatterns)
        '
        'sptPatterns.Panel2
        '
        Me.sptPatterns.Panel2.Controls.Add(Me.lvwPlaylists)
        Me.sptPatterns.Panel2.Controls.Add(Me.lvwMediaDetails)
        Me.sptPatterns.Size = New System.Drawing.Size(793, 399)
        Me.sptPatterns.SplitterDistance = 371
        Me.sptPatterns.SplitterWidth = 6
        Me.sptPatterns.TabIndex = 0
        '
        'lvwUnused
        '
        Me.lvwUnused.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvwUnused.Location = New System.Drawing.Point(0, 244)
        Me.lvwUnused.Name = "lvwUnused"
        Me.lvwUnused.Size = New System.Drawing.Size(371, 155)
        Me.lvwUnused.TabIndex = 1
        Me.lvwUnused.UseCompatibleStateImageBehavior = False
        Me.lvwUnused.Visible = False
        '
        'tvwPatterns
        '
        Me.tvwPatterns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwPatterns.Location = New System.Drawing.Point(0, 0)
        Me.tvwPatterns.Name = "tvwPatterns"
        Me.tvwPatterns.Size = New System.Drawing.Size(371, 399)
        Me.tvwPatterns.TabIndex = 0
        '
        'lvwPlaylists
        '
        Me.lvwPlaylists.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvwPlaylists.Location = New System.Drawing.Point(0, 244)
        Me.lvwPlaylists.Name = "lvwPlaylists"
        Me.lvwPlaylists.Size = New System.Drawing.Size(416, 155)
        Me.lvwPlaylists.TabIndex = 1
        Me.lvwPlaylists.UseCompatibleStateImageBehavior = False
        '
        'lvwMediaDetails
        '
        Me.lvwMediaDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.lvwMediaDetails.Location = New System.Drawing.Point(0, 0)
        Me.lvwMediaDetails.Name = "lvwMediaDetails"
        Me.lvwMediaDetails.Size = New System.Drawing.Size(416, 264)
        Me.lvwMediaDetails.TabIndex = 0
        Me.lvwMediaDetails.UseCompatibleStateImageBehavior = False
        '
        'tabExport
        '
        Me.tabExport.Controls.Add(Me.lvwExport)
        Me.tabExport.Location = New System.Drawing.Point(4, 22)
        Me.tabExport.Name = "tabExport"
        Me.tabExport.Padding = New System.Windows.Forms.Padding(3)
        Me.tabExport.Size = New System.Drawing.Size(799, 405)
        Me.tabExport.TabIndex = 1
        Me.tabExport.Text = "Export"
        Me.tabExport.UseVisualStyleBackColor = True
        '
        'lvwExport
        '
        Me.lvwExport.CheckBoxes = True
        Me.lvwExport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmPath, Me.clmArtist, Me.clmTitle, Me.clmAlbum, Me.clmGenre, Me.clmBPM, Me.clmBitrate, Me.clmLength, Me.clmKey, Me.clmGain, Me.clmComment})
        Me.lvwExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwExport.Location = New System.Drawing.Point(3, 3)
        Me.lvwExport.Name = "lvwExport"
        Me.lvwExport.Size = New System.Drawing.Size(793, 399)
        Me.lvwExport.TabIndex = 1
        Me.lvwExport.UseCompatibleStateImageBehavior = False
        Me.lvwExport.View = System.Windows.Forms.View.Details
        '
        'clmPath
        '
        Me.clmPath.Text = "Path"
        '
        'clmArtist
        '
        Me.clmArtist.Text = "Artist"
        '
        'clmTitle
        '
        Me.clmTitle.Text = "Title"
        '
        'clmAlbum
        '
        Me.clmAlbum.Text = "Album"
        '
        'clmGenre
        '
        Me.clmGenre.Text = "Genre"
        '
        'clmBPM
        '
        Me.clmBPM.Text = "BPM"
        '
        'clmBitrate
        '
        Me.clmBitrate.Text = "Bitrate"
        '
        'clmLength
        '
        Me.clmLength.Text = "Length"
        '
        'clmKey
        '
        Me.clmKey.Text = "Key"
        '
        'clmGain
        '
        Me.clmGain.Text = "Gain"
        '
        'clmComment
        '
        Me.clmComment.Text = "Comment"
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(807, 24)
        Me.mnuMain.TabIndex = 1
        Me.mnuMain.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddDatabase, Me.mnuAddFiles, Me.mnuAddFolder, Me.mnuAddPlaylists, Me.mnuSearch, Me.mnuSearchNext, Me.mnuUnused, Me.mnuExport, Me.ToolStripMenuItem1, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuAddDatabase
        '
        Me.mnuAddDatabase.Name = "mnuAddDatabase"
        Me.mnuAddDatabase.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuAddDatabase.Size = New System.Drawing.Size(190, 22)
        Me.mnuAddDatabase.Text = "Add Database"
        '
        'mnuAddFiles
        '
        Me.mnuAddFiles.Name = "mnuAddFiles"
        Me.mnuAddFiles.Size = New System.Drawing.Size(190, 22)
        Me.mnuAddFiles.Text = "Add File(s)"
        Me.mnuAddFiles.Visible = False
        '
        'mnuAddFolder
        '
        Me.mnuAddFolder.Name = "mnuAddFolder"
        Me.mnuAddFolder.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuAddFolder.Size = New System.Drawing.Size(190, 22)
        Me.mnuAddFolder.Text = "Add Folder"
        '
        'mnuAddPlaylists
        '
        Me.mnuAddPlaylists.Name = "mnuAddPlaylists"
        Me.mnuAddPlaylists.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuAddPlaylists.Size = New System.Drawing.Size(190, 22)
        Me.mnuAddPlaylists.Text = "Add &Playlist(s)"
        '
        'mnuSearch
        '
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSearch.Size = New System.Drawing.Size(190, 22)
        Me.mnuSearch.Text = "&Search"
        '
        'mnuSearchNext
        '
        Me.mnuSearchNext.Name = "mnuSearchNext"
        Me.mnuSearchNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuSearchNext.Size = New System.Drawing.Size(190, 22)
        Me.mnuSearchNext.Text = "Search &Next"
        '
        'mnuUnused
        '
        Me.mnuUnused.Name = "mnuUnused"
        Me.mnuUnused.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.mnuUnused.Size = New System.Drawing.Size(190, 22)
        Me.mnuUnused.Text = "&Unused"
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuExport.Size = New System.Drawing.Size(190, 22)
        Me.mnuExport.Text = "&Export"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(187, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(190, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearAll, Me.mnuGenres, Me.mnuTags, Me.mnuFields, Me.mnuSelectAll, Me.mnuUnselectAll, Me.mnuOpenFolder})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'mnuClearAll
        '
        Me.mnuClearAll.Name = "mnuClearAll"
        Me.mnuClearAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuClearAll.Size = New System.Drawing.Size(182, 22)
        Me.mnuClearAll.Text = "&Clear All"
        '
        'mnuGenres
        '
        Me.mnuGenres.Name = "mnuGenres"
        Me.mnuGenres.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuGenres.Size = New System.Drawing.Size(182, 22)
        Me.mnuGenres.Text = "&Genres"
        '
        'mnuTags
        '
        Me.mnuTags.Name = "mnuTags"
        Me.mnuTags.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuTags.Size = New System.Drawing.Size(182, 22)
        Me.mnuTags.Text = "Tags"
        Me.mnuTags.Visible = False
        '
        'mnuFields
        '
        Me.mnuFields.Name = "mnuFields"
        Me.mnuFields.Size = New System.Drawing.Size(182, 22)
        Me.mnuFields.Text = "&Fields"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.Size = New System.Drawing.Size(182, 22)
        Me.mnuSelectAll.Text = "Select All"
        '
        'mnuUnselectAll
        '
        Me.mnuUnselectAll.Name = "mnuUnselectAll"
        Me.mnuUnselectAll.Size = New System.Drawing.Size(182, 22)
        Me.mnuUnselectAll.Text = "Unselect All"
        '
        'mnuOpenFolder
        '
        Me.mnuOpenFolder.Name = "mnuOpenFolder"
        Me.mnuOpenFolder.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpenFolder.Size = New System.Drawing.Size(182, 22)
        Me.mnuOpenFolder.Text = "&Open Folder"
        Me.mnuOpenFolder.ToolTipText = "Open the selected media's folder"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(107, 22)
        Me.mnuAbout.Text = "&About"
        '
        'iml16x16
        '
        Me.iml16x16.ImageStream = CType(resources.GetObject("iml16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.iml16x16.Images.SetKeyName(0, "vinyl.ico")
        Me.iml16x16.Images.SetKeyName(1, "DJP-Music.ico")
        Me.iml16x16.Images.SetKeyName(2, "DJP-Video.ico")
        Me.iml16x16.Images.SetKeyName(3, "DJP-Unknown.ico")
        '
        'sbrMain
        '
        Me.sbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbrStatus, Me.ToolStripProgressBar1, Me.sbrCancel, Me.sbrProgress})
        Me.sbrMain.Location = New System.Drawing.Point(0, 505)
        Me.sbrMain.Name = "sbrMain"
        Me.sbrMain.Size = New System.Drawing.Size(807, 22)
        Me.sbrMain.SizingGrip = False
        Me.sbrMain.TabIndex = 2
        Me.sbrMain.Text = "StatusStrip1"
        '
        'sbrStatus
        '
        Me.sbrStatus.Name = "sbrStatus"
        Me.sbrStatus.Size = New System.Drawing.Size(792, 17)
        Me.sbrStatus.Spring = True
        Me.sbrStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(0, 17)
        '
        'sbrCancel
        '
        Me.sbrCancel.IsLink = True
        Me.sbrCancel.LinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.sbrCancel.Name = "sbrCancel"
        Me.sbrCancel.Size = New System.Drawing.Size(117, 17)
        Me.sbrCancel.Text = "Click Here To Cancel"
        Me.sbrCancel.Visible = False
        '
        'sbrProgress
        '
        Me.sbrProgress.Name = "sbrProgress"
        Me.sbrProgress.Size = New System.Drawing.Size(100, 16)
        Me.sbrProgress.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(807, 527)
        Me.Controls.Add(Me.sbrMain)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DJT2"
        Me.tabMain.ResumeLayout(False)
        Me.tabPatterns.ResumeLayout(False)
        Me.sptPatterns.Panel1.ResumeLayout(False)
        Me.sptPatterns.Panel2.ResumeLayout(False)
        Me.sptPatterns.ResumeLayout(False)
        Me.tabExport.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.sbrMain.ResumeLayout(False)
        Me.sbrMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabPatterns As System.Windows.Forms.TabPage
    Friend WithEvents sptPatterns As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwPatterns As System.Windows.Forms.TreeView
    Friend WithEvents tabExport As System.Windows.Forms.TabPage
    Friend WithEvents lvwExport As System.Windows.Forms.ListView
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSearchNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnused As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwPlaylists As System.Windows.Forms.ListView
    Friend WithEvents lvwMediaDetails As System.Windows.Forms.ListView
    Friend WithEvents lvwUnused As System.Windows.Forms.ListView
    Friend WithEvents iml16x16 As System.Windows.Forms.ImageList
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddPlaylists As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents clmPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmArtist As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmAlbum As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmGenre As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmBPM As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmBitrate As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmLength As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmKey As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmGain As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmComment As System.Windows.Forms.ColumnHeader
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenres As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFields As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sbrMain As System.Windows.Forms.StatusStrip
    Friend WithEvents sbrStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sbrCancel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sbrProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents mnuClearAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTags As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenFolder As System.Windows.Forms.ToolStripMenuItem
End Class
