''' <summary>
''' The rules under the jobs: how a database entry becomes a track, and the exception log.
''' </summary>
Public Class RulesTests
    Inherits FormTest

    <Fact>
    Public Sub DatabaseEntry_FallsBackToFileNameAndComputesGainAndFindsPathsWithXmlCharacters()
        ShowMain()
        LoadExport()

        Dim objNoTags As ListViewItem = ExportRow("C:\Music\NoTags.mp3")
        Assert.Equal("NoTags|NoTags|0|1", String.Join("|", New String() {"Artist", "Title", "BPM", "Length"}.Select(Function(c) Cell(objNoTags, c))))
        Assert.Equal("- 20 dB", Cell(ExportRow(msMusic & "/b.mp3"), "Gain"))
        Assert.Equal("Simon", Cell(ExportRow(msMusic & "/S & G.mp3"), "Artist"))
        Assert.Equal("Quote", Cell(ExportRow("C:\Music\Don't ""Stop"".mp3"), "Artist"))
    End Sub

    <Fact>
    Public Sub LogEx_AFailedScanWritesAnEntryToTheExceptionLog()
        Dim sLog As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location) & "/ExceptionLog.txt"
        File.Delete(sLog)
        File.WriteAllText(msDatabase, "<VirtualDJ_Database><Song")
        ShowMain()
        mfrmMain.tabMain.SelectedIndex = 1

        Answer(ChooseFile(msDatabase))
        mfrmMain.mnuAddDatabase.PerformClick()
        WaitForScan()

        Assert.Empty(mfrmMain.lvwExport.Items)
        Assert.Matches("App: .*\nDate: .*\nInfo: .*Source: .*Line: ", File.ReadAllText(sLog).Replace(vbCr, ""))
    End Sub
End Class
