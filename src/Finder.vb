' Gathers distinct genre names from VirtualDJ database XML files and hands them, sorted by name,
' to the main form. ScanGenres reads the per-user database in the Documents folder, then a local
' database at the root of each logical drive, and merges each file through LoadXML into maryData
' without duplicate names. maryData, mForm and mdltAddGenres must be set before ScanGenres runs.
' ParseDirectory and ParseFiles walk a folder tree and add .M3U files to that same list.
Imports System.IO
Imports System.Xml

Partial Public Class Finder
    Inherits DJT2Base

    Private maryData As ArrayList

    Private Delegate Sub AddGenresDelegate(ByVal aryGenres As ArrayList)

    Private mForm As frmMain
    Private mdltAddGenres As AddGenresDelegate


    Public Sub ScanGenres()

        Try

            Dim sFile As String
            Dim aryDrives() As String
            Dim sDrive As String

            sFile = _
                Environment.GetFolderPath(Environment.SpecialFolder.Personal) & _
                "\VirtualDJ\VirtualDJ Database v6.xml"

            ' Missing files are skipped, so any mix of the user database and drive databases can
            ' contribute.
            If File.Exists(sFile) Then
                LoadXML(sFile)
            End If

            aryDrives = Directory.GetLogicalDrives

            For Each sDrive In aryDrives
                sFile = sDrive & "VirtualDJ Local Database v6.xml"

                If File.Exists(sFile) Then
                    LoadXML(sFile)
                End If
            Next

            maryData.Sort(New SimpleComparer("Name", SortOrder.Ascending))

            ' Invoke runs the delegate on the form's thread and waits for it, so this method can
            ' be called from a worker thread.
            mForm.Invoke(mdltAddGenres, New Object() {maryData})

        Catch ex As Exception
            LogEx.LogException(ex)
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub LoadXML(ByVal sPath As String)
        Try

            Dim xmlDoc As XmlDocument

            xmlDoc = New XmlDocument()
            ' With no resolver, loading fetches no external DTDs or entities.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(sPath)

            Dim rootNode As XmlElement = xmlDoc.DocumentElement
            ' This absolute path matches only Display elements under Song children of a
            ' VirtualDJ_Database root.
            Dim songList As XmlNodeList = rootNode.SelectNodes("/VirtualDJ_Database/Song/Display")

            Dim sGenre As String = ""

            For Each songNode As XmlNode In songList
                sGenre = GetAttribute("Genre", songNode)

                ' Genres are trimmed, and empty ones are skipped. For example, " House " becomes
                ' "House" and is added unless maryData already has that Name.
                sGenre = sGenre.Trim

                If sGenre.Length > 0 Then
                    Dim oGenre As New Genre

                    ' A genre that is new to the list starts with Selected set to True.
                    If CheckForDupilcates(sGenre, maryData, "Name", oGenre) = False Then
                        With oGenre
                            .Name = sGenre
                            .Selected = True
                        End With

                        maryData.Add(oGenre)
                    End If

                    oGenre = Nothing

                End If
            Next

            xmlDoc = Nothing

        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Searches depth first, taking a folder's files before its subfolders. An error logged in one
    ''' folder ends only that branch.
    ''' </summary>
    Private Sub ParseDirectory(ByVal aDir As DirectoryInfo)
        Try
            Dim dir As DirectoryInfo

            ParseFiles(aDir)

            For Each dir In aDir.GetDirectories
                ParseDirectory(dir)
            Next
        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub

    Private Sub ParseFiles(ByVal dirSearch As DirectoryInfo)

        Try

            Dim File As FileInfo

            For Each File In dirSearch.GetFiles
                ' ToUpper makes the extension match case-insensitive, so ".m3u" also counts.
                If File.Extension.ToUpper = ".M3U" Then
                    maryData.Add(File)
                End If
            Next

            File = Nothing

        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub
End Class
