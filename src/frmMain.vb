' Runs the main window of a media-library tool that reads a DJ database XML file and M3U
' playlists. Tab 0 holds a patterns tree, where a track becomes the child of the track that came
' before it in a playlist. Tab 1 holds a checklist of media that can be exported as CSV, HTML or
' M3U. Long work runs on background threads through a Scanner and a Finder that are given this
' form, and whole lists come in through the public AddItems, AddGenres and AddUnused methods. The
' form owns the shared state: the pattern, export, unused, genre, field and playlist lists, and
' the flag that EnableMenus reads. The fields file must be read before the export columns are
' built, and the genre choices filter every rebuild of either tab.
Imports System.Collections
Imports System.IO
Imports System.Threading
Imports System.Xml

Public Class frmMain

    ''' <summary>
    ''' Default database path under My Documents. The add commands copy it into a local variable and
    ''' ask through SetDatabasePath when the file is absent, so a path chosen there is used for that
    ''' one scan and this field never changes.
    ''' </summary>
    Private msXMLPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\VirtualDJ\VirtualDJ Database v6.xml"
    ''' <summary>
    ''' MediaInfo items behind the export tab. AddItems replaces this reference with a clone of the
    ''' list it receives, then empties the list it received.
    ''' </summary>
    Private maryExport As New ArrayList
    ''' <summary>
    ''' MediaInfo items behind the patterns tree, swapped the same way by AddItems. Node clicks look
    ''' up media details here by file path.
    ''' </summary>
    Private maryPatterns As New ArrayList
    ''' <summary>
    ''' One Fields record per possible export column, with its name, order, visibility and width.
    ''' ReadFieldsXML fills it, CreateFieldsXML writes it back, and LoadExportColumns sorts it in
    ''' place.
    ''' </summary>
    Private maryFields As New ArrayList
    ''' <summary>
    ''' Stays Nothing until AddGenres or the GenreList setter assigns it. IsGenreAvailable relies on
    ''' its handler to cope while it is Nothing.
    ''' </summary>
    Private maryGenres As ArrayList
    ''' <summary>
    ''' Stays Nothing until AddUnused stores its clone. The unused list's selection handler searches
    ''' it by file path.
    ''' </summary>
    Private maryUnused As ArrayList
    ''' <summary>
    ''' Playlist file paths stored as strings. AddMediaToTree and GetMediaPlaylists reopen and
    ''' reread every one of them on each call.
    ''' </summary>
    Private maryPlaylists As New ArrayList
    ''' <summary>
    ''' Root-node index just after the last tab-0 match, which Search Next starts from. Search
    ''' resets it to 0 when nothing is found.
    ''' </summary>
    Private miSearchPosition As Integer = 0
    ''' <summary>
    ''' Text of the last search, reused by Search Next so the user is not asked again.
    ''' </summary>
    Private msSearchParam As String
    ''' <summary>
    ''' Created in the Load handler. Each add command sets its properties first and then starts one
    ''' of its methods on mthrScan.
    ''' </summary>
    Private mobjScanner As Scanner
    ''' <summary>
    ''' Kept only while the genre scan runs; AddGenres releases it.
    ''' </summary>
    Private mobjFinderGenre As Finder
    ''' <summary>
    ''' The last scan thread started, which the status-bar Cancel aborts. It stays Nothing until the
    ''' first scan.
    ''' </summary>
    Private mthrScan As Thread
    ''' <summary>
    ''' False until the first AddItems or AddGenres call finishes. EnableMenus enables or disables
    ''' most commands from it.
    ''' </summary>
    Private mbMenuEnabled As Boolean = False

    Private Declare Function ShellAbout Lib "shell32.dll" Alias "ShellAboutA" (ByVal hWnd As Long, ByVal szApp As String, ByVal szOtherStuff As String, ByVal hIcon As Long) As Long

    Public Sub New()
        InitializeComponent()

        ' These three handlers have no Handles clause, so they are wired here. Adding a Handles
        ' clause as well would run each of them twice.
        AddHandler Load, AddressOf frmMain_Load
        AddHandler mnuAddDatabase.Click, AddressOf mnuAddDatabase_Click
        AddHandler mnuAddPlaylists.Click, AddressOf mnuAddPlaylists_Click
    End Sub

    Public Property PlaylistList() As ArrayList
        Get
            ' Hands out the live list, not a copy, so changes made by the caller show up here.
            Return maryPlaylists
        End Get
        Set(ByVal Value As ArrayList)
            maryPlaylists = Value
        End Set
    End Property

    Public Property GenreList() As ArrayList
        Get
            Return maryGenres
        End Get
        Set(ByVal Value As ArrayList)
            maryGenres = Value
            ' A Nothing value throws at Value.Count before the menu line runs. An empty list
            ' stores the value and leaves the Genres menu as it was.
            If Value.Count > 0 Then mnuGenres.Enabled = True
        End Set
    End Property

    Public Property ExportList() As ArrayList
        Get
            Return maryExport
        End Get
        Set(ByVal Value As ArrayList)
            maryExport = Value
        End Set
    End Property

    ''' <summary>
    ''' Asks for the database file and returns True only when the user confirms. The ByRef argument
    ''' changes only on OK, so on cancel or error the caller keeps its old path and gets False.
    ''' </summary>
    Private Function SetDatabasePath(ByRef sXMLPath As String) As Boolean

        Dim bResults As Boolean = False

        Try
            Dim objOBD As OpenFileDialog
            Dim sDBPath As String

            objOBD = New OpenFileDialog()
            sDBPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\VirtualDJ\"

            With objOBD
                .Title = "Select the Virtual DJ XML File"
                .DefaultExt = ".XML"
                .FileName = ""
                .Filter = "VDJ Database (*.xml)|*.xml|All files (*.*)|*.*"
                .FilterIndex = 1
                .Multiselect = False

                ' The dialog opens in the default folder only when that folder exists. Otherwise
                ' it uses the dialog's own starting folder.
                If Directory.Exists(sDBPath) Then .InitialDirectory = sDBPath

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sXMLPath = .FileName
                    bResults = True
                End If

                .Dispose()
            End With

            objOBD = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            ' Assigned in Finally so the caller gets a result even when the dialog throws.
            SetDatabasePath = bResults
        End Try

    End Function

    ''' <summary>
    ''' Writes every Fields record, visible or not, as a Field element under a DJT2_Fields root.
    ''' Each element carries Name, Order, Visible and Width attributes, and Visible is stored as
    ''' Boolean.ToString text so ReadFieldsXML can read it back with CBool.
    ''' </summary>
    Private Sub CreateFieldsXML(ByVal aryFields As ArrayList, ByVal sXMLFile As String)

        Dim objElmtRoot As XmlElement
        Dim iCount As Short
        Dim objFields As Fields
        Dim objAtt As XmlAttribute
        Dim objDecl As XmlDeclaration
        Dim objXML As XmlDocument
        Dim objNode As XmlNode

        Try
            objXML = New XmlDocument
            objDecl = objXML.CreateXmlDeclaration("1.0", Nothing, Nothing)
            objXML.AppendChild(objDecl)
            objElmtRoot = objXML.CreateElement("DJT2_Fields")
            objXML.AppendChild(objElmtRoot)

            ' Order and Width go out as Short text. A field with Order 2 and Width 120 is written
            ' as the attribute values "2" and "120".
            For iCount = 0 To aryFields.Count - 1
                objFields = CType(aryFields(iCount), Fields)
                objNode = objXML.CreateElement("Field")

                objAtt = objXML.CreateAttribute("Name")
                objAtt.Value = objFields.Name
                objNode.Attributes.Append(objAtt)

                objAtt = objXML.CreateAttribute("Order")
                objAtt.Value = objFields.Order.ToString()
                objNode.Attributes.Append(objAtt)

                objAtt = objXML.CreateAttribute("Visible")
                objAtt.Value = objFields.Visible.ToString()
                objNode.Attributes.Append(objAtt)

                objAtt = objXML.CreateAttribute("Width")
                objAtt.Value = objFields.Width.ToString()
                objNode.Attributes.Append(objAtt)

                objElmtRoot.AppendChild(objNode)
            Next

            ' The old file is deleted just before the save. Any exception before this point is
            ' logged, and the file on disk is then left untouched.
            If File.Exists(sXMLFile) Then File.Delete(sXMLFile)
            objXML.Save(sXMLFile)

            objDecl = Nothing
            objXML = Nothing
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the fields written by CreateFieldsXML. Without that file the export list's own
    ''' columns are taken, in their order.
    ''' </summary>
    Private Sub ReadFieldsXML(ByVal sXMLFile As String)

        Dim iCount As Short
        Dim objFields As Fields
        Dim objXML As XmlDocument
        Dim objNode As XmlNode

        Try
            ' Cleared first, so a second read replaces the fields rather than adding to them.
            maryFields.Clear()

            If File.Exists(sXMLFile) Then
                objXML = New XmlDocument
                objXML.Load(sXMLFile)

                ' If an element lacks one of the four attributes, Attributes returns Nothing and
                ' .Value throws. Reading stops there, the handler logs it, and maryFields keeps
                ' only the fields read before that element.
                For Each objNode In objXML.SelectNodes("/DJT2_Fields/Field")
                    objFields = New Fields

                    With objFields
                        .Name = objNode.Attributes("Name").Value
                        .Order = CShort(objNode.Attributes("Order").Value)
                        ' CBool accepts the "True" and "False" text that CreateFieldsXML wrote.
                        ' CShort throws on text that is not a number within Short range.
                        .Visible = CBool(objNode.Attributes("Visible").Value)
                        .Width = CShort(objNode.Attributes("Width").Value)
                    End With

                    maryFields.Add(objFields)
                Next

                objXML = Nothing
            Else
                ' In the Load handler this runs before LoadExportColumns clears the columns, so
                ' this fallback sees the designer's columns. Each one becomes a visible field
                ' whose Order is its position.
                For iCount = 0 To lvwExport.Columns.Count - 1
                    objFields = New Fields

                    With objFields
                        .Name = lvwExport.Columns(iCount).Text
                        .Order = iCount
                        .Width = CShort(lvwExport.Columns(iCount).Width)
                        .Visible = True
                    End With

                    maryFields.Add(objFields)
                Next
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the checked export rows to a file whose format follows the save dialog's filter
    ''' choice, then offers to open it. The CSV and HTML branches copy the visible columns as shown,
    ''' while the M3U branch goes back to maryExport for each row's length and path.
    ''' </summary>
    Private Sub Export()

        Dim objsfd As SaveFileDialog
        Dim iNumSelected As Integer
        Dim iCount As Integer
        Dim iSubCount As Short
        Dim sExportType As String
        Dim objLVI As ListViewItem
        Dim osw As StreamWriter
        Dim sPath As String
        Dim sValues As String
        Dim sValue As String
        Dim iLoop As Integer
        Dim objMediaInfo As MediaInfo
        Dim sFilePath As String

        Try
            iCount = 0
            iNumSelected = 0

            With Me.lvwExport
                ' Counts the checked rows first, so the user gets a message instead of a save
                ' dialog when there is nothing to write.
                For iCount = 0 To .Items.Count - 1
                    If .Items(iCount).Checked Then iNumSelected += 1

                Next

                ' Exit Sub inside Try still runs the Finally block, so the cursor is reset there.
                If .Items.Count = 0 Or iNumSelected = 0 Then
                    MessageBox.Show("There are no items selected to export." & vbCrLf & "Please select one or more media to export.", "Media Export", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End With

            objsfd = New SaveFileDialog()

            With objsfd
                .Title = "Select export file name and type"
                .Filter = "Comma Separated Value (*.csv)|*.csv|HTML (*.htm)|*.htm|Playlist (*.m3u)|*.m3u"

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor

                    iSubCount = 0
                    sPath = .FileName
                    ' FilterIndex is 1-based in the order of the filter string: 1 is CSV, 2 is
                    ' HTML, 3 is M3U. Select Case compares this string with the integer cases
                    ' after conversion.
                    sExportType = CStr(.FilterIndex)
                    sValues = ""
                    ' A new StreamWriter on an existing path overwrites that file.
                    osw = New StreamWriter(sPath)

                    Select Case sExportType
                        Case 1
                            ' Every header and data value is followed by a comma, so each CSV line
                            ' ends with a trailing comma. A data value with a comma, quote or line
                            ' break is quoted, its quotes doubled.
                            For iSubCount = 0 To lvwExport.Columns.Count - 1
                                sValues &= lvwExport.Columns(iSubCount).Text & ","
                            Next

                            osw.WriteLine(sValues)

                            For iCount = 0 To lvwExport.Items.Count - 1

                                If lvwExport.Items(iCount).Checked Then
                                    sValues = ""
                                    objLVI = lvwExport.Items(iCount)

                                    For iSubCount = 0 To objLVI.SubItems.Count - 1
                                        sValue = objLVI.SubItems(iSubCount).Text
                                        ' Example: the value He said "Hi", ok contains a comma and
                                        ' quotes, so it is written as "He said ""Hi"", ok"
                                        ' followed by the separating comma.
                                        If sValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then sValue = """" & sValue.Replace("""", """""") & """"
                                        sValues &= sValue & ","
                                    Next

                                    osw.WriteLine(sValues)
                                End If
                            Next

                        Case 2
                            ' The title holds the current date and time. Header and cell text
                            ' below are written without any escaping.
                            sValues = "<html><body><title>Export: " & Now() & "</title>" _
                                        & "<table border=1>"
                            osw.WriteLine(sValues)
                            sValues = "<tr>"

                            For iCount = 0 To lvwExport.Columns.Count - 1
                                sValues &= "<td>" & lvwExport.Columns(iCount).Text & "</td>"
                            Next

                            sValues &= "</tr>"
                            osw.WriteLine(sValues)

                            For iCount = 0 To lvwExport.Items.Count - 1
                                If lvwExport.Items(iCount).Checked Then
                                    sValues = "<tr>"
                                    objLVI = lvwExport.Items(iCount)

                                    For iSubCount = 0 To objLVI.SubItems.Count - 1
                                        sValues &= "<td>" & objLVI.SubItems(iSubCount).Text & "</td>"
                                    Next

                                    osw.WriteLine(sValues & "</tr>")
                                End If
                            Next

                            osw.WriteLine("</table></body></html>")

                        ' Each checked row's Tag holds the FilePath that AddItems stored. It is
                        ' compared case-sensitively with maryExport items, and the first match
                        ' writes a #TIME line with the Length value and then the path; a row with
                        ' no match writes nothing.
                        Case 3
                            iLoop = 0
                            sFilePath = ""

                            For iCount = 0 To lvwExport.Items.Count - 1
                                If lvwExport.Items(iCount).Checked Then
                                    objLVI = lvwExport.Items(iCount)
                                    sFilePath = CStr(objLVI.Tag)

                                    For iLoop = 0 To maryExport.Count - 1
                                        objMediaInfo = CType(maryExport(iLoop), MediaInfo)

                                        If objMediaInfo.FilePath = sFilePath Then
                                            osw.WriteLine("#TIME:" & CStr(objMediaInfo.Length))
                                            osw.WriteLine(objMediaInfo.FilePath)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next

                        Case 4
                            'XML

                    End Select

                    ' The writer is closed before the question, so the file is complete when it is
                    ' opened.
                    osw.Close()
                    osw.Dispose()
                    osw = Nothing

                    If MessageBox.Show("Export Completed." & vbCrLf & "Would you like to open this file?" & vbCrLf & vbCrLf _
                                       & "File: " & sPath, "Export Complete", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' Process.Start with a file path opens the file with the program
                        ' associated with its extension.
                        Process.Start(sPath)
                    End If
                End If

                .Dispose()
            End With

            objsfd = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            ' Runs on every exit path, including the early return for no checked rows.
            GC.Collect()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Adds one row to the playlists list for each stored playlist that contains the media's path.
    ''' The row shows the playlist's file name and its creation time.
    ''' </summary>
    Private Sub GetMediaPlaylists(ByVal objMediaInfo As MediaInfo)

        Dim iLoop As Short
        Dim sr As StreamReader
        Dim sPath As String
        Dim dtDateModified As DateTime
        Dim iPos As Short

        Try
            For iLoop = 0 To maryPlaylists.Count - 1
                ' Each stored playlist is reopened here, so a playlist deleted since it was added
                ' throws. The handler logs it and skips every playlist after it.
                sr = New StreamReader(maryPlaylists(iLoop).ToString())

                With sr
                    Do While .Peek <> -1
                        sPath = .ReadLine()

                        ' The line is compared without trimming and with case ignored, so a line
                        ' with extra spaces never matches. AddMediaToTree trims its lines before
                        ' comparing.
                        If sPath.ToUpper = objMediaInfo.FilePath.ToUpper() Then
                            sPath = maryPlaylists(iLoop).ToString()
                            ' GetFileDateTime returns the creation time, or the current time when
                            ' the playlist no longer exists.
                            dtDateModified = Me.GetFileDateTime(sPath)
                            ' Example: C:\Lists\Party.m3u has its last backslash at index 8, so
                            ' the row shows Party.m3u. A path without a backslash keeps its full
                            ' text.
                            iPos = sPath.LastIndexOf("\")

                            If iPos > 0 Then
                                sPath = sPath.Substring(iPos + 1)
                            End If

                            With Me.lvwPlaylists
                                .Items.Add(sPath)
                                .Items(.Items.Count - 1).SubItems.Add(dtDateModified.ToString())
                            End With

                            ' One row per playlist, even when the media appears in it more than
                            ' once.
                            Exit Do
                        End If
                    Loop

                    .Close()
                    .Dispose()
                End With

                sr = Nothing
            Next
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the details list with a Name and Value row for each non-empty property. It optionally
    ''' lists the playlists holding the media, and stores the media's folder for the Open Folder
    ''' command.
    ''' </summary>
    Private Sub ShowMediaDetails(ByVal objMediaInfo As MediaInfo, ByVal objMediaNode As MediaNode, ByVal bPlaylists As Boolean)

        Dim iPos As Short
        Dim sPath As String

        Try
            ' Taken up front, because the folder step at the end uses it after both lists are
            ' filled.
            iPos = objMediaInfo.FilePath.LastIndexOf("\")

            ' True makes both detail lists visible. They stay hidden from the Load handler until
            ' the first selection.
            Me.ShowControls(True)

            With Me.lvwMediaDetails
                .Items.Clear()
                .View = View.Details

                ' The unused list passes a node with ParentPlays 0, so this row appears only for
                ' tree nodes.
                If objMediaNode.ParentPlays > 0 Then
                    .Items.Add("Parent Plays")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaNode.ParentPlays.ToString())
                End If

                If objMediaInfo.Album.Trim.Length > 0 Then
                    .Items.Add("Album")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Album)
                End If

                If objMediaInfo.Artist.Trim.Length > 0 Then
                    ' The row is labelled Author but shows the Artist property.
                    .Items.Add("Author")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Artist)
                End If

                If objMediaInfo.Bitrate > 0 Then
                    .Items.Add("Bitrate")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Bitrate.ToString())
                End If

                If objMediaInfo.BPM > 0 Then
                    .Items.Add("BPM")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.BPM.ToString())
                End If

                If objMediaInfo.Comment.Trim.Length > 0 Then
                    .Items.Add("Comments")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Comment)
                End If

                If objMediaInfo.Composer.Trim.Length > 0 Then
                    .Items.Add("Composer")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Composer)
                End If

                ' The only row that is always added, whatever the media holds.
                .Items.Add("File Path")
                .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.FilePath)

                If objMediaInfo.FileName.Trim.Length > 0 Then
                    .Items.Add("File Name")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.FileName)
                End If

                If objMediaInfo.Gain.Trim.Length > 0 Then
                    .Items.Add("Gain")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Gain)
                End If

                If objMediaInfo.Genre.Trim.Length > 0 Then
                    .Items.Add("Genre")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Genre)
                End If

                If objMediaInfo.Key.Trim.Length > 0 Then
                    .Items.Add("Key")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Key)
                End If

                If objMediaInfo.Length > 0 Then
                    .Items.Add("Length")
                    .Items(.Items.Count - 1).SubItems.Add(CStr(objMediaInfo.Length))
                End If

                If objMediaInfo.Title.Trim.Length > 0 Then
                    .Items.Add("Title")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Title)
                End If

                If objMediaInfo.Year.Trim.Length > 0 Then
                    .Items.Add("Year")
                    .Items(.Items.Count - 1).SubItems.Add(objMediaInfo.Year)
                End If
            End With

            With Me.lvwPlaylists
                .Items.Clear()
                ' The playlists list is always emptied, so media from the unused list shows an
                ' empty playlists list.
                If bPlaylists Then Me.GetMediaPlaylists(objMediaInfo)
            End With

            ' The folder is stored with its trailing backslash for Open Folder, which is then
            ' enabled. When the path has no backslash, the Tag keeps whatever it held before.
            If iPos > 0 Then
                sPath = objMediaInfo.FilePath.Substring(0, iPos + 1)
                mnuOpenFolder.Tag = sPath
                ' EnableMenus enables Open Folder only on tab 0 and only after mbMenuEnabled has
                ' been set.
                EnableMenus()
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    Private Sub ShowControls(ByVal bHide As Boolean)

        Try
            With Me
                .lvwMediaDetails.Visible = bHide
                .lvwPlaylists.Visible = bHide
            End With
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Searches the tree depth-first for the node whose Name matches the parent path. Below that
    ''' node it adds a child named by the child path, unless a child with that Name already exists.
    ''' Names are compared without case.
    ''' </summary>
    Private Sub RecurseTreeViewNodes(ByVal sMediaChild As String, ByVal sMediaParent As String, ByVal nodMedia As TreeNode)

        Dim iLoop As Short
        Dim bExists As Boolean
        Dim sPlayed As String
        Dim iPlayed As Short
        Dim sText As String
        Dim iPos As Short
        Dim iImage As Short
        Dim objChild As TreeNode
        Dim objSub As TreeNode

        Try
            ' When this node matches, its subtree is not searched further. When it does not match,
            ' every child is tried, so each matching node in different branches gets the child.
            If nodMedia.Name.ToUpper = sMediaParent.ToUpper Then
                bExists = False
                sPlayed = ""

                For iLoop = 0 To nodMedia.Nodes.Count - 1
                    ' Every child with the same Name counts as existing, and then no node is
                    ' added.
                    If nodMedia.Nodes(iLoop).Name.ToUpper = sMediaChild.ToUpper Then
                        sPlayed = CStr(nodMedia.Nodes(iLoop).Tag)

                        If IsNumeric(sPlayed) Then
                            iPlayed += 1
                            nodMedia.Nodes(iLoop).Tag = iPlayed.ToString()
                        End If

                        bExists = True
                    End If
                Next

                If Not bExists Then
                    objChild = New TreeNode()

                    sText = ""
                    ' Example: C:\Music\Song.mp3 has its last backslash at index 8, so the node
                    ' text is Song.mp3.
                    iPos = sMediaChild.LastIndexOf("\")
                    iImage = Base.MediaIcon(sMediaChild)

                    If iPos > 0 Then
                        sText = sMediaChild.Substring(iPos + 1)
                    Else
                        sText = sMediaChild
                    End If

                    With objChild
                        .Name = sMediaChild
                        .Text = sText
                        ' A new child starts with the text "1" as its Tag.
                        .Tag = "1"
                        .ImageIndex = iImage
                        .SelectedImageIndex = iImage
                    End With

                    nodMedia.Nodes.Add(objChild)
                End If
            Else
                For Each objSub In nodMedia.Nodes
                    RecurseTreeViewNodes(sMediaChild, sMediaParent, objSub)
                Next
            End If
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the file's creation time, or the current time when the file does not exist or
    ''' reading it throws.
    ''' </summary>
    Private Function GetFileDateTime(ByVal sFilePath As String) As DateTime

        Dim dtDateCreated As DateTime = Now()

        Try
            If File.Exists(sFilePath) Then
                Dim objFileInfo As FileInfo
                objFileInfo = New FileInfo(sFilePath)
                dtDateCreated = objFileInfo.CreationTime
                objFileInfo = Nothing
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            GetFileDateTime = dtDateCreated
        End Try

    End Function

    ''' <summary>
    ''' With iStart 0 it asks for the text; any other value repeats the stored text. On tab 0 it
    ''' selects the next root node whose text contains the text, ignoring case, and on tab 1 the
    ''' first row with a matching column. A miss resets the position and disables Search Next.
    ''' </summary>
    Private Sub Search(ByVal iStart As Integer)

        Dim bFoundIt As Boolean
        Dim iCount As Short
        Dim sMediaNode As String
        Dim iSubCount As Short
        Dim objLVI As ListViewItem

        Try
            If iStart = 0 Then
                sMediaNode = InputBox("Enter the name of the media you wish to find.", "Find Media")
            Else
                sMediaNode = msSearchParam
            End If

            ' A cancelled InputBox returns an empty string. The method then returns before any
            ' stored search state changes.
            If sMediaNode.Trim.Length = 0 Then Exit Sub

            Me.Cursor = Cursors.WaitCursor

            bFoundIt = False
            msSearchParam = sMediaNode

            Select Case Me.tabMain.SelectedIndex
                Case 0
                    With Me.tvwPatterns
                        ' Only root nodes are searched, starting at iStart. Example: with roots A
                        ' - Love, B - Run and C - Lovely, searching love selects index 0 and
                        ' stores 1. Search Next then selects index 2 and stores 3, and the next
                        ' call finds nothing and resets to 0.
                        For iCount = iStart To .Nodes.Count - 1
                            sMediaNode = .Nodes(iCount).Text

                            If InStr(sMediaNode.ToUpper, msSearchParam.ToUpper) > 0 Then
                                .SelectedNode = .Nodes(iCount)

                                If .Nodes(iCount).Nodes.Count > 0 Then
                                    .Nodes(iCount).Expand()
                                End If

                                ' Stored as the index after the match, so Search Next does not
                                ' find the same node again.
                                miSearchPosition = iCount + 1
                                Me.mnuSearchNext.Enabled = True

                                bFoundIt = True
                                Exit For
                            End If
                        Next
                    End With

                Case 1
                    iSubCount = 0

                    With Me.lvwExport
                        ' The export search always scans from the first row. Search Next on this
                        ' tab therefore finds the same row again.
                        For iCount = 0 To .Items.Count - 1
                            objLVI = .Items(iCount)

                            'search the first column
                            If InStr(objLVI.Text.ToUpper(), msSearchParam.ToUpper()) > 0 Then
                                ' The row is added to the selection; rows selected earlier stay
                                ' selected.
                                .Items(iCount).Selected = True
                                bFoundIt = True
                            End If

                            'search all the other columns
                            For iSubCount = 0 To objLVI.SubItems.Count - 1
                                If InStr(objLVI.SubItems(iSubCount).Text.ToUpper, msSearchParam.ToUpper) > 0 Then
                                    .Items(iCount).Selected = True
                                    bFoundIt = True
                                    Exit For
                                End If
                            Next

                            'if found, don't look anymore
                            If bFoundIt Then Exit For
                        Next
                    End With

            End Select

            If Not bFoundIt Then
                miSearchPosition = 0
                Me.mnuSearchNext.Enabled = False
                Me.Cursor = Cursors.Default
                MessageBox.Show("No instance of " & msSearchParam & " could be found", "Media not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Sorts the field list by its Order property in place, then adds a column for each visible
    ''' field with that field's name and width. Example: fields with orders 2, 0 and 1, where order
    ''' 1 is hidden, give two columns, order 0 then order 2. Column positions therefore need not
    ''' equal Order values.
    ''' </summary>
    Private Sub LoadExportColumns()

        Dim objFields As Fields
        Dim iCount As Integer

        Try
            maryFields.Sort(New SimpleComparer("Order", SortOrder.Ascending))
            Me.lvwExport.Columns.Clear()

            For iCount = 0 To maryFields.Count - 1
                objFields = CType(maryFields(iCount), Fields)
                If objFields.Visible Then Me.lvwExport.Columns.Add(objFields.Name, objFields.Width)
            Next

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the menus for the current tab and the loaded state. The add commands are available only
    ''' on tab 1, and Open Folder only on tab 0 once a folder has been stored.
    ''' </summary>
    Private Sub EnableMenus()

        Try
            Select Case Me.tabMain.SelectedIndex
                Case 0
                    With Me
                        .mnuAddDatabase.Enabled = False
                        .mnuAddFiles.Enabled = False
                        .mnuAddFolder.Enabled = False

                        ' Open Folder needs three things: the loaded flag, a Tag, and a Tag that
                        ' is not blank after trimming. ShowMediaDetails stores that Tag.
                        If mbMenuEnabled Then
                            If .mnuOpenFolder.Tag IsNot Nothing Then
                                If .mnuOpenFolder.Tag.ToString.Trim.Length > 0 Then
                                    .mnuOpenFolder.Enabled = True
                                Else
                                    .mnuOpenFolder.Enabled = False
                                End If
                            Else
                                .mnuOpenFolder.Enabled = False
                            End If

                        Else
                            .mnuOpenFolder.Enabled = False
                        End If
                    End With

                Case 1
                    With Me
                        ' The add commands follow the loaded flag here, so none of them can start
                        ' before the first list has been loaded.
                        .mnuAddDatabase.Enabled = mbMenuEnabled
                        .mnuAddFiles.Enabled = mbMenuEnabled
                        .mnuAddFolder.Enabled = mbMenuEnabled
                        .mnuOpenFolder.Enabled = False
                    End With

            End Select

            ' Applied on every tab after the tab-specific part. This overrides the GenreList
            ' setter for the Genres menu, and it enables Search Next whenever the flag is set,
            ' even before any search.
            With Me
                .mnuAddPlaylists.Enabled = mbMenuEnabled
                .mnuGenres.Enabled = mbMenuEnabled
                .mnuSearch.Enabled = mbMenuEnabled
                .mnuSearchNext.Enabled = mbMenuEnabled
                .mnuUnused.Enabled = mbMenuEnabled
            End With
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Checks or unchecks every export row on tab 1. On tab 0 it does nothing.
    ''' </summary>
    Private Sub SelectAll(ByVal bChecked As Boolean)

        Dim iCount As Integer

        Try
            iCount = 0

            Select Case Me.tabMain.SelectedIndex
                Case 0

                Case 1
                    With Me.lvwExport
                        For iCount = 0 To .Items.Count - 1
                            .Items(iCount).Checked = bChecked
                        Next
                    End With

            End Select

            Exit Sub

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    Private Function IsGenreAvailable(ByVal objMediaInfo As MediaInfo) As Boolean

        'Valid values:  true = search request explicetly says the genres
        'No genre search?  Then should always return True assuming that all genres are to be displayed
        Dim bResult As Boolean = True
        ' Returns the Selected flag of the first genre whose name equals the media's genre,
        ' ignoring case. When no genre matches, the default True keeps the media. Before the
        ' genres are loaded maryGenres is Nothing, so Count throws, the handler logs it and the
        ' result stays True.
        Dim iCount As Short
        Dim objGenre As Genre

        Try
            For iCount = 0 To maryGenres.Count - 1
                objGenre = CType(maryGenres(iCount), Genre)

                If objGenre.Name.ToUpper = objMediaInfo.Genre.ToUpper() Then
                    bResult = objGenre.Selected
                    ' Exit Try leaves the loop, and the Finally block below still assigns the
                    ' result.
                    Exit Try
                End If
            Next

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            IsGenreAvailable = bResult
        End Try

    End Function

    ''' <summary>
    ''' Adds each path for which DJT2Base.CheckForDupilcates returns False when given the path and
    ''' maryPlaylists. Paths are stored in the order given.
    ''' </summary>
    Private Sub AddPlaylists(ByVal sPlaylists() As String)

        Dim iCount As Short
        Dim objBase As DJT2Base

        Try
            objBase = New DJT2Base()

            For iCount = 0 To sPlaylists.Length - 1
                If Not objBase.CheckForDupilcates(sPlaylists(iCount), maryPlaylists) Then
                    maryPlaylists.Add(sPlaylists(iCount))
                End If
            Next

            objBase = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Scans every stored playlist for the media's path. Each time it finds the path right after
    ''' another media line, it attaches the media below every tree node that holds that earlier
    ''' path.
    ''' </summary>
    Private Sub AddMediaToTree(ByVal objMediaInfo As MediaInfo)

        Dim iCount As Short
        Dim iSubCount As Integer
        Dim objMediaNode As MediaNode
        Dim objsr As StreamReader
        Dim sMediaPath As String
        Dim sLastMediaPath As String
        Dim bIsInTree As Boolean

        Try
            'create the media tree, 1 level at a time
            iCount = 0
            ' sLastMediaPath is set once, before the playlist loop, so the last media line of one
            ' playlist is the predecessor of the first line of the next.
            iSubCount = 0
            sLastMediaPath = ""
            sMediaPath = ""
            bIsInTree = False

            For iCount = 0 To maryPlaylists.Count - 1
                objsr = New StreamReader(maryPlaylists(iCount).ToString())

                With objsr
                    Do While .Peek() <> -1
                        sMediaPath = .ReadLine()
                        sMediaPath = sMediaPath.Trim

                        ' Blank lines and lines starting with # are skipped and do not replace the
                        ' remembered previous path.
                        If sMediaPath.Length > 0 AndAlso sMediaPath.Substring(0, 1) <> "#" Then
                            ' Example: a playlist holding C:\a.mp3 then C:\b.mp3 gives, for media
                            ' b, a match with a as the previous path. B is then added under every
                            ' node whose Tag is C:\a.mp3. The first media line of the first
                            ' playlist has no predecessor and adds nothing.
                            If sMediaPath.ToUpper = objMediaInfo.FilePath.ToUpper AndAlso sLastMediaPath.Trim.Length > 0 Then
                                ' Each root node is handed to RecurseTreeView, which walks the
                                ' whole subtree beneath it.
                                For iSubCount = 0 To Me.tvwPatterns.Nodes.Count - 1
                                    objMediaNode = CType(Me.tvwPatterns.Nodes(iSubCount), MediaNode)
                                    RecurseTreeView(sMediaPath, sLastMediaPath, objMediaNode, objMediaInfo)
                                Next
                            End If

                            sLastMediaPath = sMediaPath
                        End If
                    Loop

                    .Dispose()
                End With

                objsr = Nothing
            Next

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Walks nodMedia's subtree children-first. At every node whose Tag equals the parent path, it
    ''' adds a MediaNode for the media, or raises ParentPlays on the child already holding that
    ''' path. All comparisons ignore case.
    ''' </summary>
    Private Sub RecurseTreeView(ByVal sMediaChild As String, ByVal sMediaParent As String, _
                                ByVal nodMedia As MediaNode, ByVal objMediaInfo As MediaInfo)

        Dim bExists As Boolean
        Dim iLoop As Short
        Dim objChild As MediaNode
        Dim iImageIndex As Short

        Try
            bExists = False

            ' The children are visited before the node itself, so a child added to this node below
            ' is not visited again during this call.
            For iLoop = 0 To nodMedia.Nodes.Count - 1
                objChild = CType(nodMedia.Nodes(iLoop), MediaNode)
                RecurseTreeView(sMediaChild, sMediaParent, objChild, objMediaInfo)
            Next

            If nodMedia.Tag.ToString.ToUpper = sMediaParent.ToUpper Then

                For iLoop = 0 To nodMedia.Nodes.Count - 1
                    ' Every child is assumed to carry a Tag. A node with a Nothing Tag throws at
                    ' ToString, and the handler logs it.
                    If nodMedia.Nodes(iLoop).Tag.ToString.ToUpper = objMediaInfo.FilePath.ToUpper() Then
                        bExists = True
                        Exit For
                    End If
                Next

                If Not bExists Then
                    iImageIndex = Base.MediaIcon(objMediaInfo.FilePath)
                    objChild = New MediaNode()

                    With objChild
                        .Tag = objMediaInfo.FilePath
                        .Text = objMediaInfo.Artist & " - " & objMediaInfo.Title
                        ' A new child starts at 1, and each later match of the same parent and
                        ' child pair adds 1.
                        .ParentPlays = 1
                        .ImageIndex = iImageIndex
                        .SelectedImageIndex = iImageIndex
                    End With

                    nodMedia.Nodes.Add(objChild)
                    objChild = Nothing
                Else
                    ' After Exit For, iLoop still holds the index of the matching child.
                    objChild = CType(nodMedia.Nodes(iLoop), MediaNode)
                    objChild.ParentPlays += 1
                End If
            End If

            objChild = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Adds 1 to ParentPlays on the first pattern item whose path matches, ignoring case. The item
    ''' is written back into the list, which keeps the change when MediaInfo is a value type.
    ''' </summary>
    Private Sub AddParentView(ByVal objMediaInfo As MediaInfo)

        Dim iCount As Integer
        Dim objMediaList As MediaInfo

        Try
            For iCount = 0 To maryPatterns.Count - 1
                objMediaList = CType(maryPatterns(iCount), MediaInfo)
                If objMediaList.FilePath.ToUpper = objMediaInfo.FilePath.ToUpper Then
                    objMediaList.ParentPlays += 1
                    maryPatterns(iCount) = objMediaList
                    Exit For
                End If
            Next

            objMediaList = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the genre list and then turns the menus on. The clone is taken before the caller's
    ''' list is cleared, so maryGenres keeps every item.
    ''' </summary>
    Public Sub AddGenres(ByVal aryGenres As ArrayList)

        Try
            maryGenres = aryGenres.Clone()
            aryGenres.Clear()
            aryGenres = Nothing
            ' Drops the finder so it can be collected once its thread has handed over the genres.
            mobjFinderGenre = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            ' Runs even after an error, so the menus are enabled however the copy ended.
            mbMenuEnabled = True
            EnableMenus()
            StatusBarInfo("Ready")
            GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds tab 0's tree or tab 1's rows from the list given, keeping a clone of it as the
    ''' tab's list. Rows and nodes are added only for media allowed by the genre filter. The list
    ''' passed in is always emptied at the end.
    ''' </summary>
    Public Sub AddItems(ByVal aryMedia As ArrayList, ByVal iTab As Short)

        Dim iCount As Integer
        Dim iSubCount As Integer
        Dim objMediaInfo As MediaInfo
        Dim bExists As Boolean
        Dim iIcon As Short
        Dim objMediaNode As MediaNode
        Dim iSubColumnCount As Short
        Dim objLVI As ListViewItem
        Dim sValue As String

        Try
            Me.Cursor = Cursors.WaitCursor
            StatusBarInfo("Loading media.  One moment please.")

            iCount = 0
            iSubCount = 0
            bExists = False

            Select Case iTab
                Case 0
                    'patterns
                    iIcon = 0
                    ' Two passes each call StatusBarProgress once per item, giving 2 × Count steps
                    ' against a maximum of 2 × Count − 2. Example: 3 items set the maximum to 4,
                    ' and at step 5 StatusBarProgress raises it to 6.
                    StatusBarProgressMax((aryMedia.Count - 1) * 2)
                    ' The clone must happen before the Finally clears aryMedia, because callers
                    ' often pass maryPatterns itself.
                    maryPatterns = CType(aryMedia.Clone(), ArrayList)

                    With Me.tvwPatterns
                        .Nodes.Clear()
                        .ImageList = iml16x16
                    End With

                    'Add the node
                    For iCount = 0 To maryPatterns.Count - 1
                        StatusBarProgress()
                        objMediaInfo = CType(maryPatterns(iCount), MediaInfo)
                        bExists = False

                        ' Only root nodes are checked for duplicates, by Tag and ignoring case, so
                        ' each path becomes at most one root.
                        For iSubCount = 0 To Me.tvwPatterns.Nodes.Count - 1
                            If tvwPatterns.Nodes.Item(iSubCount).Tag.ToString().ToUpper = objMediaInfo.FilePath.ToUpper Then
                                bExists = True
                                Exit For
                            End If
                        Next

                        ' Media whose genre is deselected gets no root, and in the second pass no
                        ' children either.
                        If Not bExists AndAlso Me.IsGenreAvailable(objMediaInfo) Then
                            objMediaNode = New MediaNode()
                            iIcon = Base.MediaIcon(objMediaInfo.FilePath)

                            With objMediaNode
                                ' Name and Tag both hold the path. IsMediaPlayed matches on Name,
                                ' while node clicks and RecurseTreeView match on Tag.
                                .Name = objMediaInfo.FilePath
                                .Tag = objMediaInfo.FilePath
                                .Text = objMediaInfo.Artist & " - " & objMediaInfo.Title
                                .ImageIndex = iIcon
                                .SelectedImageIndex = iIcon
                            End With

                            Me.tvwPatterns.Nodes.Add(objMediaNode)
                            objMediaNode = Nothing
                        End If
                    Next

                    'Now add the sub nodes
                    For iCount = 0 To maryPatterns.Count - 1
                        StatusBarProgress()
                        objMediaInfo = CType(maryPatterns(iCount), MediaInfo)

                        If Me.IsGenreAvailable(objMediaInfo) Then Me.AddMediaToTree(objMediaInfo)
                    Next

                    StatusBarReset(False)
                    StatusBarInfo("")

                    ' Asked on every tab-0 rebuild, including rebuilds started from the Genres
                    ' menu.
                    If MessageBox.Show("Do you want to load unused media?", "Unused Media", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Me.AddUnusedToList()
                    End If

                Case 1
                    'export view
                    StatusBarProgressMax(aryMedia.Count - 1)
                    ' StatusBarProgressMax got Count − 1, and StatusBarProgress grows the maximum
                    ' when the last step would pass it.
                    maryExport = CType(aryMedia.Clone(), ArrayList)
                    Me.lvwExport.Items.Clear()

                    For iCount = 0 To maryExport.Count - 1
                        StatusBarProgress()
                        objMediaInfo = CType(maryExport(iCount), MediaInfo)

                        If IsGenreAvailable(objMediaInfo) Then
                            sValue = ""
                            objLVI = New ListViewItem()

                            With objMediaInfo
                                ' The column header text picks the property. Column 0 sets the
                                ' item text, and each later column appends a subitem in column
                                ' order. A header that matches no case appends nothing, so the
                                ' values after it move one column to the left.
                                For iSubColumnCount = 0 To Me.lvwExport.Columns.Count - 1
                                    sValue = lvwExport.Columns(iSubColumnCount).Text

                                    Select Case sValue.ToUpper
                                        Case Is = "ALBUM"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Album
                                            Else
                                                ' The subitem is created with the column index as
                                                ' text, which is replaced at once by the value.
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Album
                                            End If

                                        Case Is = "ARTIST"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Artist
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Artist
                                            End If

                                        Case Is = "BITRATE"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = CStr(.Bitrate)
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = CStr(.Bitrate)
                                            End If

                                        Case Is = "BPM"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = CStr(.BPM)
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = CStr(.BPM)
                                            End If

                                        Case Is = "COMMENT"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Comment
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Comment
                                            End If

                                        Case Is = "COMPOSER"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Composer
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Composer
                                            End If

                                        Case Is = "FILE"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .FileName
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .FileName
                                            End If

                                        Case Is = "GAIN"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Gain
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Gain
                                            End If

                                        Case Is = "GENRE"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Genre
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Genre
                                            End If

                                        Case Is = "KEY"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Key
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Key
                                            End If

                                        Case Is = "LENGTH"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = CStr(.Length)
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = CStr(.Length)
                                            End If

                                        Case Is = "PATH"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .FilePath
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .FilePath
                                            End If

                                        Case Is = "TITLE"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Title
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Title
                                            End If

                                        Case Is = "YEAR"
                                            If iSubColumnCount = 0 Then
                                                objLVI.Text = .Year
                                            Else
                                                objLVI.SubItems.Add(CStr(iSubColumnCount)).Text = .Year
                                            End If
                                    End Select
                                Next

                                ' The check state comes from the media's Selected flag. The Tag
                                ' keeps the path that the M3U export matches on.
                                objLVI.Checked = .Selected
                                objLVI.Tag = .FilePath
                                Me.lvwExport.Items.Add(objLVI)
                            End With

                            objLVI = Nothing

                        End If
                    Next

            End Select

            objMediaInfo = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            'Release the array we used to find things
            aryMedia.Clear()
            aryMedia = Nothing
            GC.Collect()

            ' Loading any list turns the menus on for good.
            Me.mbMenuEnabled = True
            Me.EnableMenus()
            StatusBarReset(False)
            StatusBarInfo("")
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Splits tab 0 between the tree at the top and the unused list at the bottom. The list shows
    ''' the media not already present as a root of the tree, sorted by text, and a clone of the
    ''' input is kept for later lookups.
    ''' </summary>
    Public Sub AddUnused(ByVal aryUnused As ArrayList)

        Dim iHeight As Short
        Dim iCount As Integer
        Dim objMediaInfo As MediaInfo
        Dim objLVI As ListViewItem

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Example: a 600-pixel form gives 260, so the tree is 260 high and the unused list
            ' 220.
            iHeight = CShort(Me.Height / 2 - 40)
            iCount = 0

            StatusBarInfo("Loading unused media.  One moment please...")

            'The tree view
            With Me.tvwPatterns
                .Dock = DockStyle.Top
                .Height = iHeight
            End With

            'The unused list view
            With Me.lvwUnused
                .Columns.Clear()
                .Columns.Add("Media", 300)
                .SmallImageList = iml16x16
                .Dock = DockStyle.Bottom
                .Height = iHeight - 40
                .View = View.Details
                .Visible = True
                .Items.Clear()

                For iCount = 0 To aryUnused.Count - 1
                    objMediaInfo = CType(aryUnused(iCount), MediaInfo)

                    ' Media that the patterns tree holds were played.
                    If Not IsMediaPlayed(objMediaInfo.FilePath) Then
                        ' Each item's Name holds the path, which the unused list's selection
                        ' handler uses to find the media again.
                        objLVI = New ListViewItem()

                        With objLVI
                            .Name = objMediaInfo.FilePath
                            .Text = objMediaInfo.Artist & " - " & objMediaInfo.Title
                            .ImageIndex = Base.MediaIcon(objMediaInfo.FilePath)
                        End With

                        .Items.Add(objLVI)
                        objLVI = Nothing
                    End If
                Next

                StatusBarInfo("Sorting unused media.  One moment please...")
                ' Setting Sorting after the items are added sorts them in place by their text.
                .Sorting = SortOrder.Ascending
            End With

            'Save the array
            maryUnused = aryUnused.Clone
            ' The clone has already been stored, so clearing the caller's list does not empty
            ' maryUnused.
            aryUnused.Clear()
            aryUnused = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            StatusBarReset(False)
            StatusBarInfo("")
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Asks for the media folder and scans it for media the database knows. Cancelling the folder
    ''' or the database choice ends the command.
    ''' </summary>
    Private Sub AddUnusedToList()
        'invokes the scan of a media folder for unused media
        Dim objFBD As FolderBrowserDialog
        Dim sPath As String
        Dim sDBPath As String

        Try
            objFBD = New FolderBrowserDialog()
            sPath = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)

            With objFBD
                .Description = "Select the folder that holds your media."
                .ShowNewFolderButton = False

                ' The dialog starts in My Music only when that folder exists.
                If Directory.Exists(sPath) Then .SelectedPath = sPath

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    sDBPath = msXMLPath

                    If Not File.Exists(sDBPath) Then
                        ' Fills only the local sDBPath, so msXMLPath keeps its default and the
                        ' question comes back on the next command.
                        If Not SetDatabasePath(sDBPath) Then
                            ' Exit Try skips the scan. The Finally block still resets the cursor.
                            Exit Try
                        End If
                    End If

                    ' The scanner gets a fresh media list, the chosen folder and the database path
                    ' before ScanUnused starts on its own thread.
                    With mobjScanner
                        .Media = New ArrayList
                        .UnusedPath = objFBD.SelectedPath
                        .XMLPath = sDBPath
                        mthrScan = New Threading.Thread(AddressOf .ScanUnused)
                    End With

                    With mthrScan
                        ' Background threads do not keep the process alive once the form closes.
                        .IsBackground = True
                        .Start()
                    End With

                End If

                .Dispose()
            End With

            objFBD = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            GC.Collect()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when a root node of the patterns tree has this path as its Name, ignoring case.
    ''' Child nodes are not checked.
    ''' </summary>
    Public Function IsMediaPlayed(ByVal sFilePath As String) As Boolean

        Dim bFound As Boolean = False
        Dim iCount As Integer

        Try
            iCount = 0

            With tvwPatterns
                For iCount = 0 To .Nodes.Count - 1
                    If .Nodes(iCount).Name.ToUpper = sFilePath.ToUpper Then
                        bFound = True
                        ' Exit Try jumps straight to Finally, which returns the found flag.
                        Exit Try
                    End If
                Next
            End With

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            IsMediaPlayed = bFound
        End Try

    End Function

    Public Sub StatusBarInfo(ByVal sStatus As String)

        Try
            sbrStatus.Text = sStatus
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Hides or shows the progress bar and Cancel, and sets the bar back to 0. The maximum is left
    ''' unchanged.
    ''' </summary>
    Public Sub StatusBarReset(ByVal bShow As Boolean)

        Try
            sbrCancel.Visible = bShow

            With sbrProgress
                .Visible = bShow
                .Minimum = 0
                .Value = 0
            End With
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the bar one step, raising the maximum by 2 when the step would go past it. Example:
    ''' with maximum 4 and value 4 the maximum becomes 6 and the value 5, so the bar never throws
    ''' for running past its end.
    ''' </summary>
    Public Sub StatusBarProgress()

        Try
            With sbrProgress
                If .Maximum < .Value + 1 Then .Maximum += 2
                .Value += 1
            End With
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Starts a run: sets the maximum, puts the bar at 0, and shows the bar and the Cancel button.
    ''' </summary>
    Public Sub StatusBarProgressMax(ByVal iMax As Integer)

        Try
            With Me.sbrProgress
                .Maximum = iMax
                .Value = 0
                .Visible = True
            End With

            sbrCancel.Visible = True
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

#Region "Form Methods"
    ''' <summary>
    ''' Creates the scanner, sets up the lists and starts reading the genres on a background
    ''' thread; AddGenres enables the menus when they are in.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim thrGenres As Thread

        Try
            ' Created first, because every add command and the drag-and-drop handler use it.
            mobjScanner = New Scanner(Me)

            ' Must run before LoadExportColumns. That method clears the columns, and ReadFieldsXML
            ' falls back to the existing columns when the fields file is absent.
            ReadFieldsXML(Application.StartupPath & "\DJT2.Fields.xml")
            LoadExportColumns()

            With Me.lvwMediaDetails
                .Columns.Add("Name", 100)
                .Columns.Add("Value", 300)
                .View = View.Details
            End With

            With Me.lvwPlaylists
                .Columns.Add("Playlist", 250)
                .Columns.Add("Date", 150)
                .View = View.Details
            End With

            ' The detail lists stay hidden until media is selected. With the loaded flag still
            ' False, EnableMenus disables most commands.
            ShowControls(False)
            EnableMenus()

            StatusBarInfo("Loading genres.  One moment please.")
            ' Kept in a field so that AddGenres can release it afterwards.
            mobjFinderGenre = New Finder(Me)
            thrGenres = New Thread(AddressOf mobjFinderGenre.ScanGenres)

            With thrGenres
                .IsBackground = True
                .Start()
            End With

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Sizes the detail lists and the tab control from the form height. Example: at 600 the details
    ''' list gets 300, the playlists list moves to 260 and the tab control gets 520.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim iHeight As Short

        Try
            iHeight = CShort(Me.Height)
            Me.lvwMediaDetails.Height = CInt(iHeight / 2)
            Me.lvwPlaylists.Top = CInt(iHeight / 2 - 40)
            Me.tabMain.Height = iHeight - 80
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub
#End Region

#Region "Export Methods"
    ''' <summary>
    ''' Sorts the export list by the clicked column, always ascending, and rebuilds the rows from
    ''' it.
    ''' </summary>
    Private Sub lvwExport_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwExport.ColumnClick
        'Adds the column sort
        Dim sColumnName As String

        Try
            Me.Cursor = Cursors.WaitCursor
            sColumnName = lvwExport.Columns(e.Column).Text

            ' The Path and File columns show FilePath and FileName.
            Select Case sColumnName.ToUpper
                ' Other headers are passed through as property names, so each header must match a
                ' MediaInfo property for SimpleComparer.
                Case "PATH"
                    sColumnName = "FilePath"
                Case "FILE"
                    sColumnName = "FileName"
            End Select

            maryExport.Sort(New SimpleComparer(sColumnName, SortOrder.Ascending))
            ' AddItems clones the sorted list into maryExport and then empties the list passed, so
            ' maryExport ends up as the sorted clone.
            Me.AddItems(maryExport, 1)

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Copies a resized column's width into the field with the same name, ignoring case. The whole
    ''' fields file is rewritten on every change.
    ''' </summary>
    Private Sub lvwExport_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvwExport.ColumnWidthChanged
        'Sets the width of the column
        Dim iCount As Short
        Dim objFields As Fields

        Try
            Me.Cursor = Cursors.WaitCursor
            iCount = 0

            For iCount = 0 To maryFields.Count - 1
                objFields = CType(maryFields(iCount), Fields)

                If objFields.Name.ToUpper = lvwExport.Columns(e.ColumnIndex).Text.ToUpper Then
                    objFields.Width = CShort(lvwExport.Columns(e.ColumnIndex).Width)
                    maryFields(iCount) = objFields
                    Me.CreateFieldsXML(maryFields, Application.StartupPath & "\DJT2.Fields.xml")
                    Exit For
                End If
            Next

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "Media Tree Methods"
    ''' <summary>
    ''' Hands the dropped paths to the scanner's FileNames. No scan thread is started here.
    ''' </summary>
    Private Sub tvwPatterns_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwPatterns.DragDrop

        Dim sFiles() As String

        Try

            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                sFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())
                mobjScanner.FileNames = sFiles
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub


    Private Sub tvwPatterns_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwPatterns.DragEnter
        'Verify that the item dragged is really a file
        Try
            ' Only file drops get the Copy effect. Without it the DragDrop handler is not raised.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch objException As Exception
            logEx.LogException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the clicked node's media in maryPatterns by the path in its Tag, ignoring case. It
    ''' then shows the media's details along with its playlists.
    ''' </summary>
    Private Sub tvwPatterns_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwPatterns.NodeMouseClick

        Dim iCount As Integer
        Dim objMediaInfo As MediaInfo
        Dim objMediaNode As MediaNode
        Dim sFilePath As String

        Try
            Me.Cursor = Cursors.WaitCursor
            StatusBarInfo("Getting media details.  One moment please.")

            sFilePath = e.Node.Tag.ToString().ToUpper
            ' The cast assumes every node in the tree is a MediaNode, as AddItems and
            ' RecurseTreeView create them.
            objMediaNode = CType(e.Node, MediaNode)

            For iCount = 0 To maryPatterns.Count - 1
                objMediaInfo = CType(maryPatterns(iCount), MediaInfo)

                If objMediaInfo.FilePath.ToUpper() = sFilePath Then
                    Me.ShowMediaDetails(objMediaInfo, objMediaNode, True)
                    Exit For
                End If
            Next

            objMediaInfo = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            StatusBarInfo("")
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "Splitter Methods"
    ''' <summary>
    ''' Goes back to the normal color once the drag ends; SplitterMoving turns it red while it runs.
    ''' </summary>
    Private Sub sptPatterns_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles sptPatterns.SplitterMoved

        Try
            Me.sptPatterns.BackColor = SystemColors.Control
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    Private Sub sptPatterns_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles sptPatterns.SplitterMoving

        Try
            Me.sptPatterns.BackColor = Color.Red
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

#End Region

#Region "Menu Methods"
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        'Displays the about dialog
        Try

            ' Shows the product name and version taken from the assembly.
            MessageBox.Show(Application.ProductName & " " & _
                            Application.ProductVersion & vbCrLf & _
                            "Copyright 2010 Sample Author @ sample.example", _
                            "About " & Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    ''' <summary>
    ''' Every song of the chosen database becomes an export row. Cancelling the choice ends the
    ''' command.
    ''' </summary>
    Private Sub mnuAddDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'invokes the scan of a whole database
        Dim sDBPath As String

        Try
            sDBPath = msXMLPath

            ' Unlike the other add commands, this always asks for the database, even when the
            ' default file exists.
            If SetDatabasePath(sDBPath) Then
                Me.Cursor = Cursors.WaitCursor

                With mobjScanner
                    .CurrentTab = 1
                    ' Gives the scanner the same list object the export tab uses, not a copy.
                    .Media = maryExport
                    .FileNames = New String() {sDBPath}
                    mthrScan = New Threading.Thread(AddressOf .ScanDatabase)
                End With

                With mthrScan
                    .IsBackground = True
                    .Start()
                End With
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            GC.Collect()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The playlists feed the patterns tree on tab 0 and the export list on tab 1. Cancelling the
    ''' database choice ends the command.
    ''' </summary>
    Private Sub mnuAddPlaylists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'invokes the scan of the chosen playlists
        Dim objOFD As OpenFileDialog
        Dim iTab As Short
        Dim sDBPath As String

        Try
            objOFD = New OpenFileDialog()

            With objOFD
                .Title = "Select the playlists you want to add"
                .DefaultExt = ".m3u"
                .Filter = "Playlists (*.m3u)|*.m3u|All files (*.*)|*.*"
                .FilterIndex = 1
                ' Several playlists can be chosen at once, and all of them go to the scanner.
                .Multiselect = True

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    sDBPath = msXMLPath
                    ' Read before the database question, so the scan targets the tab that was
                    ' active when the dialog closed.
                    iTab = CType(tabMain.SelectedIndex, Short)

                    If Not File.Exists(sDBPath) Then
                        If Not SetDatabasePath(sDBPath) Then
                            Exit Try
                        End If
                    End If

                    ' The tree and the details read the playlists again.
                    AddPlaylists(.FileNames)

                    ' The tab decides which of the form's lists the scanner receives.
                    Select Case iTab
                        Case 0
                            mobjScanner.Media = maryPatterns
                        Case 1
                            mobjScanner.Media = maryExport
                    End Select

                    With mobjScanner
                        .CurrentTab = iTab
                        .FileNames = objOFD.FileNames
                        .XMLPath = sDBPath
                        mthrScan = New Threading.Thread(AddressOf .ScanPlaylist)
                    End With

                    With mthrScan
                        .IsBackground = True
                        .Start()
                    End With

                End If

                .Dispose()
            End With

            objOFD = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            GC.Collect()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Scans the chosen folder and the folders beneath it for the listed media types, using the
    ''' list of the active tab.
    ''' </summary>
    Private Sub mnuAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddFolder.Click
        'invokes the scan of folders and files for media beneath a folder
        Dim objFBD As FolderBrowserDialog
        Dim sPath As String
        Dim iTab As Short
        Dim sDirPath As String
        Dim sDBPath As String

        Try
            objFBD = New FolderBrowserDialog()
            sPath = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)

            With objFBD
                .Description = "Select the folder you want to add."
                .ShowNewFolderButton = False

                If Directory.Exists(sPath) Then .SelectedPath = sPath

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    sDirPath = .SelectedPath
                    sDBPath = msXMLPath
                    iTab = CType(tabMain.SelectedIndex, Short)

                    If Not File.Exists(sDBPath) Then
                        If Not SetDatabasePath(sDBPath) Then
                            Exit Try
                        End If
                    End If

                    Select Case iTab
                        Case 0
                            mobjScanner.Media = maryPatterns
                        Case 1
                            mobjScanner.Media = maryExport
                    End Select

                    With mobjScanner
                        .CurrentTab = iTab
                        ' Upper-case extensions with a leading dot, separated by commas, in the
                        ' form the scanner is given.
                        .FileExtentions = ".MP3,.WMA,.WAV,.CDA,.ASF,.OGG,.AAC,.AVI,.MPG,.MPEG,.WMV,.MOV,.DIVX,.M4V"
                        .FolderPath = sDirPath
                        .XMLPath = sDBPath

                        mthrScan = New Threading.Thread(AddressOf .ScanFolder)
                    End With

                    With mthrScan
                        .IsBackground = True
                        .Start()
                    End With

                End If

                .Dispose()
            End With

            objFBD = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            GC.Collect()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Empties the views and lists of the current tab. The stored playlist paths are kept, so later
    ''' tree builds and details still read them.
    ''' </summary>
    Private Sub mnuClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearAll.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            Select Case Me.tabMain.SelectedIndex
                Case 0
                    'clear all of the views.
                    Me.tvwPatterns.Nodes.Clear()
                    Me.lvwMediaDetails.Items.Clear()
                    Me.lvwPlaylists.Items.Clear()
                    Me.lvwUnused.Items.Clear()

                    ' maryUnused stays Nothing until AddUnused runs, which is why both lists are
                    ' checked first.
                    If Not maryPatterns Is Nothing Then maryPatterns.Clear()
                    If Not maryUnused Is Nothing Then maryUnused.Clear()
                    ' Leaves straight to Finally; GC.Collect and the cursor reset still run.
                    Exit Try

                Case 1
                    'Export
                    Me.lvwExport.Items.Clear()
                    maryExport.Clear()

            End Select

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            GC.Collect()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        'Exits the application
        Try
            ' Hiding first removes the window from view before it closes.
            Me.Hide()
            Me.Close()
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    Private Sub mnuExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        Export()
    End Sub

    ''' <summary>
    ''' After a confirmed change, the fields file is saved and the columns and export rows are rebuilt.
    ''' </summary>
    Private Sub mnuFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFields.Click
        'Allows the user to select the fields that they want to work with
        Dim objFields As FieldSelection

        Try

            objFields = New FieldSelection()
            With objFields
                ' The dialog gets the same list object, so it can change the fields in place.
                .FieldList = maryFields

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    maryFields = .FieldList
                    CreateFieldsXML(maryFields, Application.StartupPath & "\DJT2.Fields.xml")
                    LoadExportColumns()
                    ' The rows are rebuilt so they line up with the new columns.
                    Me.AddItems(maryExport, 1)
                End If

                .Dispose()
            End With

            objFields = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user choose genres, then rebuilds the current tab with the new filter.
    ''' </summary>
    Private Sub mnuGenres_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenres.Click
        'Allows the user to select the genres they want to see / filter on
        Dim objGenres As Genres

        Try
            objGenres = New Genres()
            With objGenres
                .GenreList = Me.GenreList

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Goes through the property setter, which enables the Genres menu when the
                    ' list is not empty.
                    Me.GenreList = .GenreList

                    Select Case Me.tabMain.SelectedIndex
                        Case 0
                            ' A tab-0 rebuild asks again whether to load unused media.
                            Me.AddItems(Me.maryPatterns, 0)

                        Case 1
                            Me.AddItems(Me.maryExport, 1)

                    End Select

                End If

                .Dispose()
            End With

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    Private Sub mnuOpenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenFolder.Click

        Dim sFilePath As String

        Try
            sFilePath = CStr(mnuOpenFolder.Tag)

            ' The Tag was stored by ShowMediaDetails with a trailing backslash.
            If sFilePath.Trim.Length > 0 Then
                ' Quoted and without the trailing backslash, so the folder arrives as one
                ' argument and no backslash escapes the closing quote.
                Process.Start("explorer.exe", """" & sFilePath.TrimEnd("\"c) & """")
            End If

        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub


    Private Sub mnuSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch.Click
        ' Passing 0 makes Search prompt for new text.
        Search(0)
    End Sub

    Private Sub mnuSearchNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearchNext.Click
        ' Repeats the stored text from the root after the last match.
        Search(miSearchPosition)
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        ' Has an effect only on the export tab.
        SelectAll(True)
    End Sub

    Private Sub mnuUnselectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUnselectAll.Click
        SelectAll(False)
    End Sub

    Private Sub mnuUnused_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnused.Click
        ' The same scan of unused media that can follow a tab-0 load.
        AddUnusedToList()
    End Sub

    Private Sub sbrCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbrCancel.Click
        'abort the thread

        Try
            ' Before any scan mthrScan is Nothing, so this throws and the handler logs it.
            ' Otherwise Abort raises ThreadAbortException in the scan thread.
            mthrScan.Abort()
            StatusBarReset(False)
            StatusBarInfo("Cancelled")
        Catch objException As Exception
            logEx.LogException(objException)
        End Try

    End Sub

    Private Sub tabMain_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabMain.SelectedIndexChanged
        ' The add commands and Open Folder depend on the tab, so the menus are reset on every tab
        ' change.
        EnableMenus()
    End Sub
#End Region

#Region "Media List Methods"
    ''' <summary>
    ''' Shows the details of the unused media whose path is the item's Name. It uses a new MediaNode
    ''' with ParentPlays 0 and no playlists.
    ''' </summary>
    Private Sub lvwUnused_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwUnused.ItemSelectionChanged
        'display the media
        Dim iCount As Integer
        Dim objMediaInfo As MediaInfo
        Dim objMediaNode As MediaNode
        Dim sFilePath As String

        Try
            Me.Cursor = Cursors.WaitCursor

            ' The event fires on deselection as well, so the details show the item that was just
            ' deselected.
            sFilePath = e.Item.Name
            objMediaNode = New MediaNode()

            For iCount = 0 To maryUnused.Count - 1
                objMediaInfo = CType(maryUnused(iCount), MediaInfo)

                If objMediaInfo.FilePath.ToUpper() = sFilePath.ToUpper() Then
                    objMediaNode.ParentPlays = 0
                    ' Passing False leaves the playlists list empty for unused media.
                    Me.ShowMediaDetails(objMediaInfo, objMediaNode, False)
                    Exit For
                End If
            Next

            objMediaNode = Nothing
            objMediaInfo = Nothing

        Catch objException As Exception
            logEx.LogException(objException)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
#End Region

End Class
