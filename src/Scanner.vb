' Scanner looks up media files in VirtualDJ XML databases and hands the resulting MediaInfo
' records to the main form. Its four public scans take paths from different sources: every Song in
' database files, every acceptable file under FolderPath, the entry lines of playlists, or the
' files under UnusedPath. Each path is passed through GetMediaDetails, which fills a MediaInfo
' from the matching Song element of mxmlDoc. Media must be assigned a list before a scan, because
' results are appended to it and duplicates are checked against it. Status, progress and results
' reach the form only through Invoke on the delegates bound in the constructor.
Imports System.IO
Imports System.Xml
Imports System.Math

Public Class Scanner
    Inherits DJT2Base
#Region "Scanner specific delegates"
    Private Delegate Sub DisplayStatusDelegate(ByVal sStatus As String)
    Private Delegate Sub StatusBarProgressMaxDelegate(ByVal iMax As Integer)
    Private Delegate Sub StatusBarProgressDelegate()
    Private Delegate Sub AddItemsDelegate(ByVal aryMedia As ArrayList, ByVal iTab As Short)
    Private Delegate Sub AddUnusedDelegate(ByVal aryUnused As ArrayList)
#End Region

#Region "Scanner specific variables"
    ''' <summary>
    ''' The database every lookup searches first. Each scan loads or assigns it before any path is
    ''' looked up, and ScanFolder, ScanPlaylist and ScanUnused set it back to Nothing when they
    ''' finish.
    ''' </summary>
    Private mxmlDoc As XmlDocument
    Private miStatusMax As Integer
    Private miCurrentTab As Short
    Private msUnusedPath As String
    Private msFolderPath As String
    Private msXMLPath As String
    Private maryMedia As ArrayList
    ''' <summary>
    ''' Holds database XML files for ScanDatabase, or playlist text files for ScanPlaylist and
    ''' GetLineCount, depending on which scan is called.
    ''' </summary>
    Private msFileNames() As String
    Private mdltAddUnused As AddUnusedDelegate
    Private mdltAddItems As AddItemsDelegate
    Private mdltDisplayStatus As DisplayStatusDelegate
    Private mdltStatusBarProgressMax As StatusBarProgressMaxDelegate
    Private mdltStatusBarProgress As StatusBarProgressDelegate
    Private mForm As frmMain
#End Region

    ''' <summary>
    ''' Every report goes to frmForm, through the form's own status, progress and list methods.
    ''' </summary>
    Public Sub New(ByVal frmForm As frmMain)
        Try
            mForm = frmForm
            mdltDisplayStatus = AddressOf mForm.StatusBarInfo
            mdltStatusBarProgressMax = AddressOf mForm.StatusBarProgressMax
            mdltStatusBarProgress = AddressOf mForm.StatusBarProgress
            mdltAddItems = AddressOf mForm.AddItems
            mdltAddUnused = AddressOf mForm.AddUnused
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    Public Property CurrentTab() As Short
        Get
            Return miCurrentTab
        End Get
        Set(ByVal Value As Short)
            miCurrentTab = Value
        End Set
    End Property

    Public Property UnusedPath() As String
        Get
            Return msUnusedPath
        End Get
        Set(ByVal Value As String)
            msUnusedPath = Value
        End Set
    End Property

    Public Property FolderPath() As String
        Get
            Return msFolderPath
        End Get
        Set(ByVal Value As String)
            msFolderPath = Value
        End Set
    End Property

    Public Property XMLPath() As String
        Get
            Return msXMLPath
        End Get
        Set(ByVal Value As String)
            msXMLPath = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the list every scan appends to. If it is Nothing, the first Add throws, and the
    ''' error is only logged.
    ''' </summary>
    Public Property Media() As ArrayList
        Get
            Return maryMedia
        End Get
        Set(ByVal value As ArrayList)
            maryMedia = value
        End Set
    End Property

    Public Property FileNames() As String()
        Get
            Return msFileNames
        End Get
        Set(ByVal Value() As String)
            msFileNames = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends the path's MediaInfo to maryMedia only when CheckForDupilcates reports no match on
    ''' FilePath and GetMediaDetails finds the song; otherwise the path is skipped without any
    ''' report.
    ''' </summary>
    Private Sub AddMedia(ByVal sFilePath As String)
        Dim dMedia As MediaInfo

        Try
            dMedia = New MediaInfo

            ' Invoke runs the form's method on the form's thread and waits for it, so the status
            ' shows this path before the lookup starts.
            mForm.Invoke(mdltDisplayStatus, New Object() {"Reviewing: " & sFilePath})
            If Not CheckForDupilcates(sFilePath, maryMedia, "FilePath", dMedia) Then
                If GetMediaDetails(sFilePath, "0", dMedia) Then
                    maryMedia.Add(dMedia)
                End If
            End If

            dMedia = Nothing
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Counts every line of every playlist, blank and "#" lines included, and sends the total as
    ''' the progress maximum; ScanPlaylist steps only for entry lines. An unreadable file ends the
    ''' count, and no maximum is sent.
    ''' </summary>
    Private Sub GetLineCount()
        Dim iCtr As Integer = 0
        Dim iCount As Integer
        Dim sr As System.IO.StreamReader = Nothing
        Dim sRead As String = ""

        Try
            iCount = 0
            sRead = ""
            For iCtr = 0 To FileNames.Length - 1 Step 1
                sr = New StreamReader(FileNames(iCtr))
                With sr
                    Do While .Peek <> -1
                        sRead = .ReadLine
                        iCount += 1
                    Loop
                    .Close()
                    .Dispose()
                End With
                sr = Nothing
            Next

            mForm.Invoke(mdltStatusBarProgressMax, New Object() {iCount})
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            ' A playlist whose reading failed is closed here.
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the whole accumulated list and CurrentTab to the form in one call once a scan is over.
    ''' </summary>
    Private Sub AddItems()
        Try
            mForm.Invoke(mdltAddItems, New Object() {maryMedia, CurrentTab})
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the file's creation time, or the current time when the file is absent or its time
    ''' cannot be read.
    ''' </summary>
    Private Function GetFileDateTime(ByVal sFilePath As String) As Date
        Dim dtDate As Date = Now
        Try
            If File.Exists(sFilePath) Then
                Dim f As System.IO.FileInfo = New System.IO.FileInfo(sFilePath)
                dtDate = f.CreationTime()
                f = Nothing
            End If
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            GetFileDateTime = dtDate
        End Try
    End Function

    ''' <summary>
    ''' The text from the last dot on, such as ".mp3", is searched for case-insensitively inside
    ''' FileExtentions. Text without a dot is rejected.
    ''' </summary>
    Private Function IsFileAcceptable(ByVal sPlaylistPath As String) As Boolean
        Dim sExt As String
        Dim iPos As Int16
        Dim bFound As Boolean = False

        Try
            iPos = CShort(sPlaylistPath.LastIndexOf("."))
            If iPos > -1 Then
                sExt = sPlaylistPath.Substring(iPos)
                If FileExtentions.ToLower.IndexOf(sExt.ToLower) > -1 Then
                    bFound = True
                End If
            End If
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            IsFileAcceptable = bFound
        End Try
    End Function

    ''' <summary>
    ''' Case-insensitive linear search by FilePath. Exit Function inside the Try still runs the
    ''' Finally, which is what copies True into the result.
    ''' </summary>
    Private Function DoesMediaExist(ByVal sMediaPath As String) As Boolean
        Dim bFound As Boolean = False
        Dim iCount As Integer
        Dim dInfo As MediaInfo

        Try
            iCount = 0
            For iCount = 0 To maryMedia.Count - 1 Step 1
                dInfo = CType(maryMedia.Item(iCount), MediaInfo)
                If dInfo.FilePath.ToUpper = sMediaPath.ToUpper Then
                    bFound = True
                    Exit Function
                End If
            Next
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            DoesMediaExist = bFound
        End Try
    End Function

    ''' <summary>
    ''' Depth-first walk: the folder's own files first, then each subfolder in turn. An error while
    ''' listing subfolders is logged and skips them, while the parent's loop goes on with the
    ''' siblings.
    ''' </summary>
    Private Sub ParseDirectory(ByVal aDir As System.IO.DirectoryInfo, ByVal bCount As Boolean)
        Dim dFolder As System.IO.DirectoryInfo

        Try
            ParseFiles(aDir, bCount)

            For Each dFolder In aDir.GetDirectories()
                ParseDirectory(dFolder, bCount)
            Next

        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' With bCount True this only raises miStatusMax for each file passing the extension and
    ''' duplicate tests. With False it looks each file up and adds it, stepping progress only for
    ''' files found in a database.
    ''' </summary>
    Private Sub ParseFiles(ByVal dirSearch As System.IO.DirectoryInfo, ByVal bCount As Boolean)
        Dim fSearch As System.IO.FileInfo
        Dim dInfo As MediaInfo

        Try
            For Each fSearch In dirSearch.GetFiles()
                ' Passing Extension instead of the full path keeps a dot in a folder name from
                ' being read as the file's extension.
                If IsFileAcceptable(fSearch.Extension) Then
                    dInfo = New MediaInfo
                    If Not CheckForDupilcates(fSearch.FullName, maryMedia, "FilePath", dInfo) Then
                        If bCount Then
                            miStatusMax += 1
                        Else
                            mForm.Invoke(mdltDisplayStatus, New Object() {"Reviewing: " & fSearch.FullName})
                            If GetMediaDetails(fSearch.FullName, "0", dInfo) Then
                                mForm.Invoke(mdltStatusBarProgress)
                                maryMedia.Add(dInfo)
                            End If
                        End If
                    End If
                    dInfo = Nothing
                End If
            Next
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' XPath string literals have no escape character. A value without ' goes in single quotes, and
    ''' one without " goes in double quotes. A value with both is split at each ', so a'b"c becomes
    ''' concat('a',"'",'b"c'). Nothing is treated as empty.
    ''' </summary>
    Private Function XPathLiteral(ByVal sValue As String) As String
        If sValue Is Nothing Then sValue = ""
        If sValue.IndexOf("'"c) < 0 Then Return "'" & sValue & "'"
        If sValue.IndexOf(""""c) < 0 Then Return """" & sValue & """"
        Return "concat('" & sValue.Replace("'", "',""'"",'") & "')"
    End Function

    ''' <summary>
    ''' Finds the Song whose FilePath equals the path exactly (case-sensitive), first in mxmlDoc and
    ''' then in the drive's local database, and fills objMediaInfo from its children. Any exception
    ''' leaves the result False, though objMediaInfo may already be partly filled.
    ''' </summary>
    Private Function GetMediaDetails(ByVal sMediaPath As String, ByVal sParentPlaysCount As String, ByRef objMediaInfo As MediaInfo) As Boolean
        Dim bFound As Boolean = False

        Try
            Dim bSuccess As Boolean = False
            Dim xmlAttribute As Xml.XmlNode
            Dim ts As TimeSpan

            xmlAttribute = mxmlDoc.SelectSingleNode("/VirtualDJ_Database/Song[@FilePath=" & XPathLiteral(sMediaPath) & "]")
            If xmlAttribute Is Nothing Then
                ' The first two characters name the drive: "D:\Music\a.mp3" gives "D:\VirtualDJ
                ' Local Database v6.xml". A path shorter than two characters throws and is logged.
                Dim sMediaFolder As String = sMediaPath.Substring(0, 2)
                Dim sXMLPath As String = sMediaFolder & "\VirtualDJ Local Database v6.xml"
                If File.Exists(sXMLPath) Then
                    ' This document is loaded afresh on every miss in mxmlDoc and is not kept
                    ' between calls.
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(sXMLPath)

                    xmlAttribute = xmlDoc.SelectSingleNode("/VirtualDJ_Database/Song[@FilePath=" & XPathLiteral(sMediaPath) & "]")
                    If Not xmlAttribute Is Nothing Then
                        bSuccess = True
                    End If
                    xmlDoc = Nothing
                End If
            Else
                bSuccess = True
            End If

            If bSuccess Then
                Dim sArtist As String = ""
                Dim sTitle As String = ""
                Dim sGenre As String = ""
                Dim sAlbum As String = ""
                Dim sYear As String = ""
                Dim sComment As String = ""
                Dim sComposer As String = ""
                Dim sValue As String = ""
                Dim iBPM As Integer = 0
                Dim sBitrate As String = ""
                Dim sLength As String = ""
                Dim iLengthSeconds As Integer = 0
                Dim sVolume As String = ""
                Dim sKey As String = ""
                Dim nVolume As Double = 0

                Dim iCount As Int16

                ' Element names are matched case-insensitively. If an element repeats, the last
                ' one read wins.
                For iCount = 0 To xmlAttribute.ChildNodes.Count - 1 Step 1
                    With xmlAttribute.ChildNodes.Item(iCount)
                        Select Case .Name.ToUpper
                            Case "DISPLAY"
                                If .Attributes.Count > 0 Then
                                    sArtist = GetAttribute("Author", xmlAttribute.ChildNodes.Item(iCount))
                                    sTitle = GetAttribute("Title", xmlAttribute.ChildNodes.Item(iCount))
                                    sGenre = GetAttribute("Genre", xmlAttribute.ChildNodes.Item(iCount))
                                    sAlbum = GetAttribute("Album", xmlAttribute.ChildNodes.Item(iCount))
                                    sYear = GetAttribute("Year", xmlAttribute.ChildNodes.Item(iCount))
                                    sComposer = GetAttribute("Composer", xmlAttribute.ChildNodes.Item(iCount))
                                End If

                            Case "BPM"
                                If .Attributes.Count > 0 Then
                                    ' Bpm is read as samples per beat at 44100 Hz: 26460 gives 60
                                    ' / 26460 * 44100 = 100 beats per minute. A value of 0 makes
                                    ' the quotient infinite, CInt throws, and the song is not
                                    ' added.
                                    sValue = GetAttribute("Bpm", xmlAttribute.ChildNodes.Item(iCount))
                                    sValue = sValue.Trim
                                    If IsNumeric(sValue) Then
                                        iBPM = CInt(60 / CLng(sValue) * 44100)
                                    Else
                                        iBPM = 0
                                    End If
                                End If

                            Case "INFOS"
                                If .Attributes.Count > 0 Then
                                    sBitrate = GetAttribute("Bitrate", xmlAttribute.ChildNodes.Item(iCount))
                                    ' SongLength is in samples at 44100 Hz, so 9922500 becomes 225
                                    ' seconds and then "3.45".
                                    sLength = GetAttribute("SongLength", xmlAttribute.ChildNodes.Item(iCount))
                                    sLength = sLength.Trim
                                    If IsNumeric(sLength) Then
                                        iLengthSeconds = CInt(CLng(sLength) / 44100)
                                    Else
                                        iLengthSeconds = 0
                                    End If
                                    ts = New TimeSpan(0, 0, iLengthSeconds)
                                    ' Written as minutes.seconds with two-digit seconds, so 5 min 7
                                    ' s becomes "5.07" and is later read by Val as 5.07. Whole hours
                                    ' are dropped by TimeSpan.Minutes.
                                    sLength = ts.Minutes & "." & ts.Seconds.ToString("00")
                                End If

                            Case "FAME"
                                If .Attributes.Count > 0 Then
                                    sVolume = GetAttribute("Volume", xmlAttribute.ChildNodes.Item(iCount))
                                    sVolume = sVolume.Trim()
                                    If IsNumeric(sVolume) Then
                                        ' Volume is a linear level relative to 8231, converted to
                                        ' decibels. 8231 gives "+ 0 dB", 16462 gives 20 * log10(2)
                                        ' ≈ 6.02, shown as "+ 6 dB", and 4116 gives about -6.02,
                                        ' shown as "- 6 dB".
                                        nVolume = 20 * Log((CLng(sVolume) / 8231), 10)
                                    Else
                                        nVolume = 0
                                    End If
                                    ' The sign is written separately from the magnitude, which is
                                    ' rounded to one decimal, so -3.46 appears as "- 3.5 dB".
                                    If nVolume >= 0 Then
                                        nVolume = Round(nVolume, 1)
                                        sVolume = "+ " & nVolume.ToString & " dB"
                                    Else
                                        nVolume = -Round(nVolume, 1)
                                        sVolume = "- " & nVolume.ToString & " dB"
                                    End If

                                    sKey = GetAttribute("Key", xmlAttribute.ChildNodes.Item(iCount))
                                End If

                            Case "COMMENT"
                                sComment = .InnerText
                        End Select
                    End With
                Next

                With objMediaInfo
                    ' Every caller shown passes "0" here.
                    .ParentPlays = CInt(sParentPlaysCount)

                    If sTitle.Trim.Length > 0 Then
                        .Title = sTitle
                    Else
                        ' Without a Title or Author in Display, both title and artist fall back to
                        ' the file name without its extension.
                        .Title = ParseMediaName(sMediaPath, True)
                    End If

                    If sArtist.Trim.Length > 0 Then
                        .Artist = sArtist
                    Else
                        .Artist = ParseMediaName(sMediaPath, True)
                    End If

                    .Album = sAlbum
                    .Genre = sGenre
                    .FilePath = sMediaPath
                    .FileName = ParseMediaName(sMediaPath, False)
                    .BPM = CShort(iBPM)
                    ' A non-numeric or empty Bitrate leaves the MediaInfo's Bitrate as it was.
                    If IsNumeric(sBitrate) Then .Bitrate = CShort(sBitrate)
                    .Gain = sVolume
                    .Key = sKey
                    ' Val reads the dot in any culture, and a song without Infos as 0.
                    .Length = Val(sLength)
                    .Comment = sComment
                    .Year = sYear
                    .Composer = sComposer
                    .Selected = True
                End With
            End If
            bFound = bSuccess
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            GC.Collect()
            GetMediaDetails = bFound
        End Try
    End Function

    ''' <summary>
    ''' Keeps the text after the last backslash and, if asked, drops everything from the last dot:
    ''' "C:\Music\song.mp3" gives "song". A path with no backslash, or with one only at index 0,
    ''' yields "". A name like ".mp3" is kept whole.
    ''' </summary>
    Private Function ParseMediaName(ByVal sMediaPath As String, ByVal bRemoveExtention As Boolean) As String
        Dim iPos As Int16
        Dim sName As String = ""
        Try
            iPos = CShort(sMediaPath.LastIndexOf("\"))
            If iPos > 0 Then
                sName = sMediaPath.Substring(iPos + 1)
            End If

            If bRemoveExtention Then
                iPos = CShort(sName.LastIndexOf("."))
                If iPos > 0 Then
                    sName = sName.Substring(0, iPos)
                End If
            End If
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            ParseMediaName = sName
        End Try
    End Function

    ''' <summary>
    ''' Each file in FileNames is both the list to scan and the database searched, so the first
    ''' lookup normally succeeds. The progress maximum is reset per file to its Song count. A
    ''' failure in any file skips AddItems, and the form gets nothing.
    ''' </summary>
    Public Sub ScanDatabase()
        Dim iCtr As Int16
        Dim sPath As String
        Dim xmlDoc As XmlDocument
        Dim xmlList As XmlNodeList
        Dim xmlItem As XmlElement
        Dim xmlNode As XmlNode

        Try
            xmlDoc = New XmlDocument
            sPath = ""
            mForm.Invoke(mdltDisplayStatus, New Object() {"Scanning database.  One moment please."})
            For iCtr = 0 To CShort(FileNames.Length - 1) Step 1
                ' Each Load replaces the content of the same XmlDocument, so only one database is
                ' held at a time.
                xmlDoc.Load(FileNames(iCtr))
                xmlItem = xmlDoc.DocumentElement
                xmlList = xmlItem.SelectNodes("/VirtualDJ_Database/Song")

                mxmlDoc = xmlDoc

                mForm.Invoke(mdltStatusBarProgressMax, New Object() {xmlList.Count})

                For Each xmlNode In xmlList
                    sPath = GetAttribute("FilePath", xmlNode)
                    If sPath.Trim.Length > 0 Then
                        mForm.Invoke(mdltStatusBarProgress)
                        AddMedia(sPath)
                    End If
                Next

                xmlItem = Nothing
                xmlList = Nothing
            Next

            xmlDoc = Nothing
            AddItems()
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Returns silently when FolderPath is missing. The walk runs twice over the same
    ''' DirectoryInfo, first counting files for the progress maximum and then looking them up
    ''' against the database at XMLPath.
    ''' </summary>
    Public Sub ScanFolder()
        Dim dirSearch As System.IO.DirectoryInfo
        Try
            If Not System.IO.Directory.Exists(FolderPath) Then Exit Sub

            mxmlDoc = New XmlDocument
            mxmlDoc.Load(XMLPath)

            mForm.Invoke(mdltDisplayStatus, New Object() {"Counting files.  One moment please."})
            dirSearch = New DirectoryInfo(FolderPath)
            ParseDirectory(dirSearch, True)
            mForm.Invoke(mdltStatusBarProgressMax, New Object() {miStatusMax})

            ParseDirectory(dirSearch, False)
            mxmlDoc = Nothing
            AddItems()
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Each trimmed line that is neither empty nor starting with "#" is taken as a media path.
    ''' AddItems sits in Finally, so the form still gets whatever was found when a load or read
    ''' fails partway.
    ''' </summary>
    Public Sub ScanPlaylist()
        Dim iCtr As Short
        Dim sr As System.IO.StreamReader = Nothing
        Dim sRead As String = ""

        Try
            iCtr = 0
            sRead = ""

            GetLineCount()

            mxmlDoc = New XmlDocument
            mxmlDoc.Load(XMLPath)
            For iCtr = 0 To CShort(FileNames.Length - 1) Step 1
                sr = New StreamReader(FileNames(iCtr))
                With sr
                    Do While .Peek <> -1
                        sRead = .ReadLine
                        sRead = sRead.Trim()
                        If sRead.Length > 0 Then
                            If sRead.Substring(0, 1) <> "#" Then
                                mForm.Invoke(mdltStatusBarProgress)
                                AddMedia(sRead)
                            End If
                        End If
                    Loop
                    .Dispose()
                End With
                sr = Nothing
            Next
            mxmlDoc = Nothing
        Catch exp As Exception
            LogEx.LogException(exp)
        Finally
            ' A playlist whose reading failed is closed here.
            If sr IsNot Nothing Then sr.Dispose()
            AddItems()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same two-pass walk as ScanFolder, on UnusedPath, but sends the list to AddUnused
    ''' without CurrentTab. The database loads before the folder check, so a bad XMLPath ends the
    ''' scan even when the folder is missing.
    ''' </summary>
    Public Sub ScanUnused()
        Dim dirSearch As System.IO.DirectoryInfo

        Try
            mxmlDoc = New XmlDocument
            mxmlDoc.Load(XMLPath)

            If System.IO.Directory.Exists(UnusedPath) Then
                mForm.Invoke(mdltDisplayStatus, New Object() {"Counting files.  One moment please."})
                dirSearch = New DirectoryInfo(UnusedPath)
                ParseDirectory(dirSearch, True)
                mForm.Invoke(mdltStatusBarProgressMax, New Object() {miStatusMax})

                ParseDirectory(dirSearch, False)
                mForm.Invoke(mdltAddUnused, New Object() {maryMedia})
            End If

            mxmlDoc = Nothing
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Sub
End Class
