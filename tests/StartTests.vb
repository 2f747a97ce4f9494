''' <summary>
''' The start: the scanner, the genre finder and the export columns that Load sets up.
''' </summary>
Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub Start_LoadsDatabaseGenresAndEnablesMenus()
        ShowMain()

        ' Each genre in the database appears once, in alphabetical order, even though House and
        ' Pop each occur twice.
        Assert.Equal(New String() {"Folk", "House", "Pop", "Techno"}, mfrmMain.GenreList.Cast(Of Genre).Select(Function(g) g.Name).ToArray())
        Assert.True(mfrmMain.mnuGenres.Enabled)
        Assert.True(mfrmMain.mnuAddPlaylists.Enabled)
        Assert.False(mfrmMain.lvwMediaDetails.Visible)
    End Sub

    <Fact>
    Public Sub Start_TakesExportColumnsFromFieldsFileElseDesigner()
        ShowMain()
        ' With no fields file, the columns are the designer's.
        Assert.Equal("Path,Artist,Title,Album,Genre,BPM,Bitrate,Length,Key,Gain,Comment", String.Join(",", mfrmMain.lvwExport.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text)))
        mfrmMain.Dispose()

        File.WriteAllText(msFieldsFile, "<DJT2_Fields><Field Name=""Title"" Order=""1"" Visible=""True"" Width=""150"" /><Field Name=""Key"" Order=""2"" Visible=""False"" Width=""50"" /><Field Name=""Artist"" Order=""0"" Visible=""True"" Width=""80"" /></DJT2_Fields>")
        ShowMain()
        ' Fields are ordered by Order and use their stored widths. Key is left out because it is
        ' not visible, and fields the file does not name get no column.
        Assert.Equal("Artist:80,Title:150", String.Join(",", mfrmMain.lvwExport.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text & ":" & c.Width)))
    End Sub

    <Theory>
    <InlineData("C:\Music\a.MP3", 1)>
    <InlineData("C:\Video\clip.m4v", 2)>
    <InlineData("C:\Music\notes.txt", 3)>
    <InlineData("C:\Music\noextension", 3)>
    Public Sub MediaIcon_MapsExtensionToImageIndex(ByVal sPath As String, ByVal iIcon As Short)
        ' The extension is matched regardless of case, and an unknown or missing extension gives
        ' 3.
        Assert.Equal(iIcon, Base.MediaIcon(sPath))
    End Sub
End Class
