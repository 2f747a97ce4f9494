Imports System.Globalization
Imports System.Threading

''' <summary>
''' The rules under the menu commands: how a database entry becomes a track, and the exception log.
''' </summary>
Public Class RulesTests
    Inherits FormTest

    <Fact>
    Public Sub DatabaseEntry_FallsBackToFileNameAndComputesGainAndLengthAndFindsPathsWithXmlCharacters()
        ' A comma as decimal separator, on the scan's thread and on the form's.
        Dim objCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("de-DE")
        Thread.CurrentThread.CurrentCulture = CultureInfo.DefaultThreadCurrentCulture
        Try
            ShowMain()
            LoadExport()
        Finally
            CultureInfo.DefaultThreadCurrentCulture = Nothing
            Thread.CurrentThread.CurrentCulture = objCulture
        End Try
        Assert.Equal("5,3", Cell(ExportRow(msMusic & "/S & G.mp3"), "Length"))

        Dim objNoTags As ListViewItem = ExportRow("C:\Music\NoTags.mp3")
        Assert.Equal("NoTags|NoTags|0|1", String.Join("|", New String() {"Artist", "Title", "BPM", "Length"}.Select(Function(c) Cell(objNoTags, c))))
        Assert.Equal("- 20 dB", Cell(ExportRow(msMusic & "/b.mp3"), "Gain"))
        Assert.Equal("Simon", Cell(ExportRow(msMusic & "/S & G.mp3"), "Artist"))
        Assert.Equal("Quote", Cell(ExportRow("C:\Music\Don't ""Stop"".mp3"), "Artist"))
    End Sub

    <Fact>
    Public Sub LogEx_AFailedScanWritesAnEntryToTheExceptionLogAndAFailedWriteIsReported()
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

        Assert.False(LogEx.SaveLog(New Exception("x"), LogEx.LogTo.File, , "x.txt", msHome & "/missing"))
        ' SaveToEmail sends nothing yet; it returns rather than ending the test run.
        Assert.False(LogEx.SaveToEmail("Subject", "Body"))
    End Sub
End Class
