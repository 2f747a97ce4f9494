''' <summary>
''' The Export tab: rows from a database, a folder or playlists, their filters and fields, and the
''' files written from the checked rows.
''' </summary>
Public Class ExportTests
    Inherits FormTest

    ''' <summary>
    ''' Each export row's Text is its file path, so this returns the paths in the list's current
    ''' order.
    ''' </summary>
    Private Function Paths() As String()
        Return mfrmMain.lvwExport.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub AddDatabase_MakesARowOfEverySongWithItsTags()
        ShowMain()
        LoadExport()

        Dim objRow As ListViewItem = ExportRow(msMusic & "/a.mp3")
        ' The cells come from a.mp3's database entry: a Bpm of 22050 shows as 120, a SongLength of
        ' 13230000 shows as 5, and a FAME Volume of 16462 shows as + 6 dB. The Comment keeps its
        ' comma and quotes as written.
        Assert.Equal("Alpha|Song A|First|House|120|320|5|Am|+ 6 dB|nice, ""slow""", String.Join("|", New String() {"Artist", "Title", "Album", "Genre", "BPM", "Bitrate", "Length", "Key", "Gain", "Comment"}.Select(Function(c) Cell(objRow, c))))
        ' A row added from the database starts checked.
        Assert.True(objRow.Checked)
    End Sub

    <Fact>
    Public Sub AddFolder_AddsOnlyKnownMediaAndNoDuplicatesOnASecondLoad()
        ShowMain()
        mfrmMain.tabMain.SelectedIndex = 1

        For iLoad As Integer = 1 To 2
            ' The OK is queued before each click, so the timer confirms the folder dialog that the
            ' command opens.
            Answer(ClickButton("OK"))
            mfrmMain.mnuAddFolder.PerformClick()
            WaitForScan()
        Next

        ' x.mp3 is in the folder but not in the database, so it gets no row, and the second load
        ' adds nothing. Ordinal order puts the capital S first.
        Assert.Equal(New String() {"S & G.mp3", "a.mp3", "b.mp3", "c.wmv"}, Paths().Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub AddPlaylists_OnExportMakesARowOfEachTrackOnce()
        ShowMain()
        mfrmMain.tabMain.SelectedIndex = 1
        ' Only the file dialog is answered, so any further dialog would be cancelled and make the
        ' next WaitFor fail.
        Answer(ChooseFile(msPlaylist))
        mfrmMain.mnuAddPlaylists.PerformClick()
        WaitFor(Function() mfrmMain.lvwExport.Items.Count = 3, "playlist rows")

        ' p1.m3u lists a, b, c, a, b; the repeats add no rows, and the rows keep the order in
        ' which each track first appears.
        Assert.Equal(New String() {"a.mp3", "b.mp3", "c.wmv"}.Select(Function(s) msMusic & "/" & s).ToArray(), Paths())
    End Sub

    <Fact>
    Public Sub Search_SelectsTheFirstMatchingRow()
        ShowMain()
        LoadExport()

        Answer(TypeText("beta"))
        mfrmMain.mnuSearch.PerformClick()
        ' The query matches b.mp3 through its Artist Beta even though the case differs, and Single
        ' also checks that only one row is selected.
        Assert.Equal(msMusic & "/b.mp3", mfrmMain.lvwExport.SelectedItems.Cast(Of ListViewItem).Single().Text)
    End Sub

    <Fact>
    Public Sub Export_WritesCheckedRowsAsCsvHtmlAndM3u()
        ShowMain()
        LoadExport()
        mfrmMain.mnuUnselectAll.PerformClick()
        ExportRow(msMusic & "/a.mp3").Checked = True

        For iType As Integer = 0 To 2
            ' Types 0, 1 and 2 are chosen in step with the .csv, .htm and .m3u names, and the No
            ' answers the message box queued after each save.
            Answer(ChooseFile(msHome & "/out" & {".csv", ".htm", ".m3u"}(iType), iType), ClickButton("No"))
            mfrmMain.mnuExport.PerformClick()
            ' Waiting until both answers are used keeps one export's dialogs from taking the next
            ' export's answers.
            AssertAnswered()
        Next

        Dim aryCsv() As String = File.ReadAllLines(msHome & "/out.csv")
        Assert.Equal("Path,Artist,Title,Album,Genre,BPM,Bitrate,Length,Key,Gain,Comment,", aryCsv(0))
        ' The header and each row end with a comma, and the comment is quoted with its inner
        ' quotes doubled.
        Assert.Equal(msMusic & "/a.mp3,Alpha,Song A,First,House,120,320,5,Am,+ 6 dB,""nice, """"slow"""""",", aryCsv(1))
        Assert.Equal(2, aryCsv.Length)
        Dim sHtml As String = File.ReadAllText(msHome & "/out.htm")
        Assert.Contains("<tr><td>" & msMusic & "/a.mp3</td><td>Alpha</td>", sHtml)
        Assert.DoesNotContain("Beta", sHtml)
        ' The M3U holds a #TIME line with the Length value 5, followed by the path.
        Assert.Equal(New String() {"#TIME:5", msMusic & "/a.mp3"}, File.ReadAllLines(msHome & "/out.m3u"))
    End Sub

    <Fact>
    Public Sub Genres_UnselectedGenreDropsItsRows()
        ShowMain()
        LoadExport()

        Answer(Sub(frmDialog)
                   Dim lstGenres As CheckedListBox = CType(frmDialog, Genres).lstGenres
                   lstGenres.SetItemChecked(lstGenres.Items.IndexOf("Techno"), False)
                   CType(frmDialog, Genres).OK_Button.PerformClick()
               End Sub)
        mfrmMain.mnuGenres.PerformClick()

        ' b.mp3 is the only Techno song, so unchecking Techno removes one of the six rows.
        Assert.Equal(5, mfrmMain.lvwExport.Items.Count)
        Assert.DoesNotContain(msMusic & "/b.mp3", Paths())
    End Sub

    <Fact>
    Public Sub Fields_MovedAndHiddenFieldsReachColumnsRowsAndNextStart()
        Const sColumns As String = "Path,Artist,Title,Genre,BPM,Bitrate,Length,Comment,Key,Gain"
        ShowMain()
        LoadExport()

        Answer(Sub(frmDialog)
                   Dim objDialog As FieldSelection = CType(frmDialog, FieldSelection)
                   objDialog.lvwFields.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Album").Checked = False
                   objDialog.lvwFields.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Comment").Selected = True
                   ' Two moves up carry Comment past Gain and then Key, so it ends up after
                   ' Length, and the unchecked Album disappears.
                   objDialog.cmdMoveUp.PerformClick()
                   objDialog.cmdMoveUp.PerformClick()
                   objDialog.OK_Button.PerformClick()
               End Sub)
        mfrmMain.mnuFields.PerformClick()
        AssertAnswered()
        Assert.Equal(sColumns, String.Join(",", mfrmMain.lvwExport.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text)))
        Dim objRow As ListViewItem = ExportRow(msMusic & "/a.mp3")
        Assert.Equal(msMusic & "/a.mp3|Alpha|Song A|House|120|320|5|nice, ""slow""|Am|+ 6 dB", String.Join("|", objRow.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text)))
        ' A new form must show the same layout, so the change has to outlive the form that made
        ' it.
        mfrmMain.Dispose()

        ShowMain()
        Assert.Equal(sColumns, String.Join(",", mfrmMain.lvwExport.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text)))
    End Sub

    <Fact>
    Public Sub SelectAllUnselectAllAndClearAll_ActOnEveryRow()
        ShowMain()
        LoadExport()

        mfrmMain.mnuUnselectAll.PerformClick()
        Assert.DoesNotContain(True, mfrmMain.lvwExport.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked))
        mfrmMain.mnuSelectAll.PerformClick()
        Assert.DoesNotContain(False, mfrmMain.lvwExport.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked))
        mfrmMain.mnuClearAll.PerformClick()
        Assert.Empty(mfrmMain.lvwExport.Items)
    End Sub

    <Fact>
    Public Sub ColumnClickSortsByPathAndAWidthChangeIsWrittenToTheFieldsFile()
        ShowMain()
        LoadExport()

        Raise(mfrmMain.lvwExport, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal(Paths().OrderBy(Function(s) s, StringComparer.Ordinal).ToArray(), Paths())
        Raise(mfrmMain.lvwExport, "OnColumnClick", New ColumnClickEventArgs(5))
        ' Column 5 is BPM, and a.mp3 is the only song with a BPM in the database, so it sorts
        ' last.
        Assert.Equal(msMusic & "/a.mp3", Paths().Last())

        mfrmMain.lvwExport.Columns(1).Width = 123
        ' Changing a width alone rewrites the fields file, where each field is stored with its
        ' name, order, visibility and width.
        Assert.Contains("<Field Name=""Artist"" Order=""1"" Visible=""True"" Width=""123"" />", File.ReadAllText(msFieldsFile))
    End Sub
End Class
