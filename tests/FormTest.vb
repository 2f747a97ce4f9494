Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the form tests: lays a song database, media and playlists under the test HOME (set by
''' DJT2.Tests.runsettings), shows a real frmMain and answers its modal dialogs in turn.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly msHome As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Protected ReadOnly msMusic As String = msHome & "/Music"
    Protected ReadOnly msPlaylist As String = msHome & "/Lists/p1.m3u"
    Protected ReadOnly msBackslashList As String = msHome & "/Lists/p2.m3u"
    Protected ReadOnly msDatabase As String = msHome & "/VirtualDJ/VirtualDJ Database v6.xml"
    Protected ReadOnly msFieldsFile As String = Application.StartupPath & "/DJT2.Fields.xml"
    Protected mfrmMain As frmMain

    Private maryAnswers As New Queue(Of Action(Of Form))
    Private maryUnexpected As New List(Of String)
    Private WithEvents mtmrAnswer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private mbAnswering As Boolean

    Protected Sub New()
        If Not msHome.EndsWith("djt2-tests-home") Then Throw New InvalidOperationException("Run with DJT2.Tests.runsettings")
        If Directory.Exists(msHome) Then Directory.Delete(msHome, True)
        Directory.CreateDirectory(msMusic)
        Directory.CreateDirectory(msHome & "/Lists")
        Directory.CreateDirectory(msHome & "/VirtualDJ")
        File.Delete(msFieldsFile)

        For Each sName As String In New String() {"a.mp3", "b.mp3", "c.wmv", "S & G.mp3", "x.mp3"}
            File.WriteAllText(msMusic & "/" & sName, "")
        Next

        File.WriteAllText(msDatabase, "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<VirtualDJ_Database Version=""6"">" & vbLf &
            Song(msMusic & "/a.mp3", "<Display Author=""Alpha"" Title=""Song A"" Genre=""House"" Album=""First"" Year=""2001"" /><Infos SongLength=""13230000"" Bitrate=""320"" /><BPM Bpm=""22050"" /><FAME Volume=""16462"" Key=""Am"" /><Comment>nice, ""slow""</Comment>") &
            Song(msMusic & "/b.mp3", "<Display Author=""Beta"" Title=""Song B"" Genre=""Techno"" /><Infos SongLength=""2646000"" /><FAME Volume=""823"" />") &
            Song(msMusic & "/c.wmv", "<Display Author=""Gamma"" Title=""Clip C"" Genre=""House"" /><Infos SongLength=""2646000"" />") &
            Song(msMusic & "/S &amp; G.mp3", "<Display Author=""Simon"" Title=""Bridge"" Genre=""Folk"" /><Infos SongLength=""14553000"" />") &
            Song("C:\Music\NoTags.mp3", "<Display Genre=""Pop"" /><Infos SongLength=""2646000"" />") &
            Song("C:\Music\Don't &quot;Stop&quot;.mp3", "<Display Author=""Quote"" Title=""Both"" Genre=""Pop"" /><Infos SongLength=""2646000"" />") &
            "</VirtualDJ_Database>" & vbLf)

        File.WriteAllText(msPlaylist, "#EXTM3U" & vbLf & String.Join(vbLf, New String() {"a.mp3", "b.mp3", "c.wmv", "a.mp3", "b.mp3"}.Select(Function(s) msMusic & "/" & s)) & vbLf)
        File.WriteAllText(msBackslashList, "C:\Music\NoTags.mp3" & vbLf & "C:\Music\Don't ""Stop"".mp3" & vbLf)
        mtmrAnswer.Start()
    End Sub

    Private Shared Function Song(ByVal sPath As String, ByVal sInner As String) As String
        Return " <Song FilePath=""" & sPath & """>" & sInner & "</Song>" & vbLf
    End Function

    ''' <summary>
    ''' Shows a new main form and waits until its genres are in and the menus are enabled.
    ''' </summary>
    Protected Function ShowMain() As frmMain
        mfrmMain = New frmMain()
        mfrmMain.Show()
        WaitFor(Function() mfrmMain.GenreList IsNot Nothing AndAlso mfrmMain.mnuSearch.Enabled, "genres loaded")
        Return mfrmMain
    End Function

    Protected Sub WaitFor(ByVal fnDone As Func(Of Boolean), ByVal sWhat As String)
        Dim dtEnd As Date = Now.AddSeconds(20)
        Do Until fnDone()
            If Now > dtEnd Then Throw New TimeoutException("Waited for: " & sWhat)
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Assert.Empty(maryUnexpected)
    End Sub

    ''' <summary>
    ''' Each action answers the next modal dialog, in order. A dialog with no answer left is
    ''' cancelled and fails the test.
    ''' </summary>
    Protected Sub Answer(ByVal ParamArray aryActions() As Action(Of Form))
        For Each actAnswer As Action(Of Form) In aryActions
            maryAnswers.Enqueue(actAnswer)
        Next
    End Sub

    ''' <summary>
    ''' Waits until the scan that a menu command started has handed its media to the form.
    ''' </summary>
    Protected Sub WaitForScan()
        Dim thrScan As Thread = GetType(frmMain).GetField("mthrScan", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mfrmMain)
        WaitFor(Function() thrScan IsNot Nothing AndAlso Not thrScan.IsAlive, "scan finished")
    End Sub

    Protected Sub AssertAnswered()
        WaitFor(Function() maryAnswers.Count = 0, "all dialogs answered")
    End Sub

    Private Sub mtmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtmrAnswer.Tick
        If mbAnswering Then Exit Sub
        For Each frmOpen As Form In New ArrayList(Application.OpenForms)
            If frmOpen.Modal AndAlso frmOpen.Visible Then
                mbAnswering = True
                Try
                    If maryAnswers.Count > 0 Then
                        maryAnswers.Dequeue()(frmOpen)
                    Else
                        maryUnexpected.Add(frmOpen.Text)
                        frmOpen.DialogResult = DialogResult.Cancel
                    End If
                Finally
                    mbAnswering = False
                End Try
                Exit For
            End If
        Next
    End Sub

    Private Shared Function Controls(ByVal frmDialog As Form) As List(Of Control)
        Dim aryAll As New List(Of Control)
        Dim aryPending As New Queue(Of Control)(frmDialog.Controls.Cast(Of Control))
        Do While aryPending.Count > 0
            Dim ctlNext As Control = aryPending.Dequeue()
            aryAll.Add(ctlNext)
            For Each ctlChild As Control In ctlNext.Controls
                aryPending.Enqueue(ctlChild)
            Next
        Loop
        Return aryAll
    End Function

    ''' <summary>
    ''' Clicks the dialog's button whose text is sButton (a message box's Yes, No, OK, a folder
    ''' browser's OK).
    ''' </summary>
    Protected Shared Function ClickButton(ByVal sButton As String) As Action(Of Form)
        Return Sub(frmDialog) Controls(frmDialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
    End Function

    ''' <summary>
    ''' Types sText into an input box and confirms it.
    ''' </summary>
    Protected Shared Function TypeText(ByVal sText As String) As Action(Of Form)
        Return Sub(frmDialog)
                   Controls(frmDialog).OfType(Of TextBox).First().Text = sText
                   ClickButton("OK")(frmDialog)
               End Sub
    End Function

    ''' <summary>
    ''' Fills a file dialog's name box with sPath, picks file type iType (0-based) when given, and
    ''' clicks Open or Save.
    ''' </summary>
    Protected Shared Function ChooseFile(ByVal sPath As String, Optional ByVal iType As Integer = -1) As Action(Of Form)
        Return Sub(frmDialog)
                   Dim aryCombos As List(Of ComboBox) = Controls(frmDialog).Where(Function(c) c.GetType() Is GetType(ComboBox)).Cast(Of ComboBox).ToList()
                   If iType >= 0 Then aryCombos.First().SelectedIndex = iType
                   aryCombos.Last().Text = sPath
                   Controls(frmDialog).OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Raises a control's protected On... event method, as a mouse click on it would.
    ''' </summary>
    Protected Shared Sub Raise(ByVal objControl As Control, ByVal sMethod As String, ByVal objArgs As EventArgs)
        objControl.GetType().GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objControl, New Object() {objArgs})
    End Sub

    ''' <summary>
    ''' Loads the playlist p1 on the Patterns tab and says No to loading unused media.
    ''' </summary>
    Protected Sub LoadPatterns()
        Answer(ChooseFile(msPlaylist), ClickButton("No"))
        mfrmMain.mnuAddPlaylists.PerformClick()
        WaitFor(Function() mfrmMain.tvwPatterns.Nodes.Count = 3, "patterns tree")
        AssertAnswered()
    End Sub

    ''' <summary>
    ''' Loads every song of the database on the Export tab.
    ''' </summary>
    Protected Sub LoadExport()
        mfrmMain.tabMain.SelectedIndex = 1
        Answer(ChooseFile(msDatabase))
        mfrmMain.mnuAddDatabase.PerformClick()
        WaitFor(Function() mfrmMain.lvwExport.Items.Count = 6, "export rows")
    End Sub

    Protected Function ExportRow(ByVal sPath As String) As ListViewItem
        Return mfrmMain.lvwExport.Items.Cast(Of ListViewItem).First(Function(i) i.Text = sPath)
    End Function

    Protected Function Cell(ByVal objRow As ListViewItem, ByVal sColumn As String) As String
        Return objRow.SubItems(mfrmMain.lvwExport.Columns.Cast(Of ColumnHeader).First(Function(c) c.Text = sColumn).Index).Text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrAnswer.Stop()
        If mfrmMain IsNot Nothing Then mfrmMain.Dispose()
        File.Delete(msFieldsFile)
    End Sub
End Class
