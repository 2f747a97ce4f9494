Module Base
    Public garyUnused As New ArrayList

    ''' <summary>
    ''' Image list indices of the media icons; 0 is the vinyl.
    ''' </summary>
    Public Enum ePlayBar
        Audio = 1
        Video = 2
        Unknown = 3
    End Enum

     ''' <summary>
     ''' Maps the extension, ignoring case, to an icon index. A path with no dot, or with a dot only
     ''' at the start, keeps the Unknown index.
     ''' </summary>
     Public Function MediaIcon(ByVal sMediaPath As String) As Short
        Dim iImageIndex As Short = ePlayBar.Unknown

        Try
            Dim iPos As Short = sMediaPath.LastIndexOf(".")

            If iPos > 0 Then
                Dim sExt As String = sMediaPath.Substring(iPos)

                Select Case sExt.ToUpper

                Case ".MP3", ".WMA", ".WAV", ".CDA", ".ASF", ".OGG", ".AAC"
                    iImageIndex = ePlayBar.Audio
                Case ".MPG", ".MPEG", ".AVI", ".WMV", ".VOB", ".MOV", ".DIVX", ".M4V"
                    iImageIndex = ePlayBar.Video

                Case Else
                    iImageIndex = ePlayBar.Unknown
                End Select

             End If

        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            MediaIcon = iImageIndex
        End Try
    End Function
#Region "Utility Rutines"
    ''' <summary>
    ''' Entries must be IO.FileInfo, and full paths are compared ignoring case. Any other entry
    ''' throws, is logged, and gives False.
    ''' </summary>
    Public Function CheckForDupilcates(ByVal sFilePath As String, ByVal aryFiles As ArrayList) As Boolean

        Dim bExist As Boolean = False
        Try
            Dim filEntry As IO.FileInfo
            For iIndex As Integer = 0 To aryFiles.Count - 1
                filEntry = aryFiles(iIndex)

                If filEntry.FullName.ToUpper = sFilePath.ToUpper Then
                    bExist = True
                    Exit For
                End If
            Next
        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            CheckForDupilcates = bExist
        End Try
    End Function
#End Region
End Module
