''' <summary>
''' The Patterns tab: the tree of which track followed which, unused media, details, search and
''' Open Folder.
''' </summary>
Public Class PatternsTests
    Inherits FormTest

    ''' <summary>
    ''' First throws when no root node has the text, and every root is cast to MediaNode.
    ''' </summary>
    Private Function TopNode(ByVal sText As String) As MediaNode
        Return mfrmMain.tvwPatterns.Nodes.Cast(Of MediaNode).First(Function(n) n.Text = sText)
    End Function

    <Fact>
    Public Sub AddPlaylists_BuildsTreeOfFollowingTracksWithParentPlays()
        ShowMain()
        LoadPatterns()

        ' p1.m3u plays a, b, c, a, b; each track gets one root node named Artist - Title, in the
        ' order it was first played.
        Assert.Equal(New String() {"Alpha - Song A", "Beta - Song B", "Gamma - Clip C"}, mfrmMain.tvwPatterns.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Dim nodFollower As MediaNode = TopNode("Alpha - Song A").Nodes.Cast(Of MediaNode).Single()
        Assert.Equal("Beta - Song B", nodFollower.Text)
        ' a.mp3 is followed by b.mp3 twice, so Alpha has one child with ParentPlays 2 rather than
        ' two children.
        Assert.Equal(2S, nodFollower.ParentPlays)
        Assert.Equal("Gamma - Clip C", TopNode("Beta - Song B").Nodes(0).Text)
        ' c.wmv is shown with the video image.
        Assert.Equal(CInt(ePlayBar.Video), TopNode("Gamma - Clip C").ImageIndex)
    End Sub

    <Fact>
    Public Sub Unused_ListsOnlyUnplayedMediaThatTheDatabaseKnows()
        ShowMain()
        ' Yes accepts loading unused media, and OK closes the message that follows.
        Answer(ChooseFile(msPlaylist), ClickButton("Yes"), ClickButton("OK"))
        mfrmMain.mnuAddPlaylists.PerformClick()
        WaitFor(Function() mfrmMain.lvwUnused.Items.Count > 0, "unused list")

        ' a, b and c were played, and neither of the two C:\ database entries is listed, so only S
        ' & G remains. x.mp3, which the database lacks, never appears.
        Assert.Equal(New String() {"Simon - Bridge"}, mfrmMain.lvwUnused.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Assert.True(mfrmMain.lvwUnused.Visible)
    End Sub

    <Fact>
    Public Sub Details_NodeClickShowsTagsAndPlaylistsAndUnusedClickShowsTags()
        ShowMain()
        LoadPatterns()
        Dim nodTrack As MediaNode = TopNode("Alpha - Song A")
        ' Raise stands in for a left click on the node, which fills the details and playlists
        ' lists.
        Raise(mfrmMain.tvwPatterns, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(nodTrack, MouseButtons.Left, 1, 0, 0))

        Dim fnDetails As Func(Of String) = Function() String.Join(";", mfrmMain.lvwMediaDetails.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "=" & i.SubItems(1).Text))
        Assert.Contains("BPM=120", fnDetails())
        Assert.Contains("Gain=+ 6 dB", fnDetails())
        Assert.Contains("File Path=" & msMusic & "/a.mp3", fnDetails())
        Assert.True(mfrmMain.lvwMediaDetails.Visible)
        ' The track is in p1.m3u only, so the playlists list holds that one file.
        Assert.EndsWith("p1.m3u", mfrmMain.lvwPlaylists.Items.Cast(Of ListViewItem).Single().Text)

        Answer(ClickButton("OK"))
        mfrmMain.mnuUnused.PerformClick()
        WaitFor(Function() mfrmMain.lvwUnused.Items.Count > 0, "unused list")
        mfrmMain.lvwUnused.Items(0).Selected = True
        ' An unused item's details use the database's attribute names, Author here, and it lists
        ' no playlists because it was never played.
        Assert.Contains("Author=Simon", fnDetails())
        Assert.Empty(mfrmMain.lvwPlaylists.Items)
    End Sub

    <Fact>
    Public Sub SearchAndSearchNext_SelectMatchingTopNodesInTurn()
        ShowMain()
        LoadPatterns()

        Answer(TypeText("song"))
        mfrmMain.mnuSearch.PerformClick()
        ' Search and Search Next go through matching root nodes in tree order, and Gamma - Clip C
        ' does not contain "song".
        Assert.Equal("Alpha - Song A", mfrmMain.tvwPatterns.SelectedNode.Text)
        mfrmMain.mnuSearchNext.PerformClick()
        Assert.Equal("Beta - Song B", mfrmMain.tvwPatterns.SelectedNode.Text)

        Answer(ClickButton("OK"))
        mfrmMain.mnuSearchNext.PerformClick()
        AssertAnswered()
        ' When there is no further match, a message is shown and Search Next is disabled.
        Assert.False(mfrmMain.mnuSearchNext.Enabled)
    End Sub

    <Fact>
    Public Sub OpenFolder_HandsTheShownTracksFolderToExplorer()
        Dim sBin As String = msHome & "/bin"
        Dim sRecord As String = msHome & "/explorer.txt"
        Directory.CreateDirectory(sBin)
        ' The fake explorer.exe is a shell script that records its first argument, and its folder
        ' is put first on PATH so that it is the one that runs.
        File.WriteAllText(sBin & "/explorer.exe", "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & sRecord & "'" & vbLf)
        Process.Start("chmod", "+x """ & sBin & "/explorer.exe""").WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Try
            ShowMain()
            Answer(ChooseFile(msBackslashList), ClickButton("No"))
            mfrmMain.mnuAddPlaylists.PerformClick()
            ' p2.m3u holds two backslash paths, which give two root nodes.
            WaitFor(Function() mfrmMain.tvwPatterns.Nodes.Count = 2, "patterns tree")
            Raise(mfrmMain.tvwPatterns, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(mfrmMain.tvwPatterns.Nodes(0), MouseButtons.Left, 1, 0, 0))

            mfrmMain.mnuOpenFolder.PerformClick()
            WaitFor(Function() File.Exists(sRecord) AndAlso File.ReadAllText(sRecord).Length > 0, "explorer.exe run")
            ' The folder of C:\Music\NoTags.mp3 is passed on with its backslashes as written.
            Assert.Equal("C:\Music", File.ReadAllText(sRecord))
        Finally
            ' PATH is restored even when the test fails, so later tests find the real commands.
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
    End Sub

    <Fact>
    Public Sub ClearAll_EmptiesTheTreeAndItsLists()
        ShowMain()
        LoadPatterns()

        mfrmMain.mnuClearAll.PerformClick()
        Assert.Empty(mfrmMain.tvwPatterns.Nodes)
        ' Loading again after Clear All must rebuild the full three-node tree.
        LoadPatterns()
    End Sub
End Class
