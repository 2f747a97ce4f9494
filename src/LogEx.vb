''' <summary>
''' Writes error text to a file or the Windows event log. SaveLog, SaveToLog and SaveToFile catch
''' their own exceptions and report failure only through their Boolean result.
''' </summary>
Module LogEx

    ''' <summary>
    ''' Values start at 1. A value that matches no member, such as 0, selects no destination below.
    ''' </summary>
    Public Enum LogTo
        Database = 1
        File = 2
        Log = 3
    End Enum

#Region " Save Log File "

    ''' <summary>
    ''' Builds one text from the exception message, the current time, and the member and line taken
    ''' from its stack trace, for example "File not found.  Date: &lt;now&gt;.  Source:
    ''' Genres.SelectGenres.  Line: 521". It then sends that text to the chosen destination.
    ''' </summary>
    Public Function SaveLog(ByVal exc As Exception, ByVal lLotTo As LogTo, _
                            Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information, _
                            Optional ByVal sFileName As String = "", _
                            Optional ByVal sFilePath As String = "", _
                            Optional ByVal bClearFile As Boolean = False) As Boolean
        Dim bSuccess As Boolean = False

        ' Returns:
        ' [True | False] 
        '       [True]: Successful, False: Failed
        Try
            '<!-- Declaration area -------------------------
            Dim sTemp As String = exc.Message & ".  Date: " & Now.ToString
            ' ProductName names the event source and heads each file entry, so changing it sends
            ' event-log entries to a new source.
            Dim sAppName As String = My.Application.Info.ProductName

            ' Build our information variables
            Dim sInformation As String = ""
            Dim sVersion As String
            Dim sLine As String = "", sMember As String = ""

            '<!-- Gather line information -------------------
            With New StackTrace(exc, True)
                ' Get the current version
                sVersion = FileVersionInfo.GetVersionInfo( _
                    System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion

                ' Each frame overwrites sMember and sLine, so the text reports the last frame in
                ' the trace, not the frame that threw. With no frames both stay empty.
                For i As Int16 = 0 To .FrameCount - 1
                    ' Get the member information first
                    With .GetFrame(i)
                        Dim method As System.Reflection.MemberInfo = .GetMethod

                        ' Get the method name
                        If i > 0 Then sMember = method.DeclaringType.Name + "." + method.Name
                        ' In VB a Nothing string equals "", so frames without debug file
                        ' information leave sLine as it was.
                        If .GetFileName <> "" Then sLine = .GetFileLineNumber
                    End With
                Next
            End With

            '<!-- Build string and save ----------------------
            ' First add the source/line information
            sTemp += ".  Source: " & sMember & ".  Line: " & sLine

            ' Now we have enough information to build
            sInformation = sTemp

            ' Find our where we want to store this information
            Select Case lLotTo
                Case LogTo.Database
                    bSuccess = LogEx.SaveToDB(sInformation, sAppName)
                Case LogTo.File
                    bSuccess = LogEx.SaveToFile(sInformation, sAppName, sFileName, sFilePath, bClearFile)
                Case LogTo.Log
                    bSuccess = SaveToLog(sInformation, sAppName, EventType)
            End Select
        Catch exc2 As Exception
            ' We could log this, but will be wise to just ignore because
            ' we are pretty much stuck on what to do.

            ' Simply set the success flag to fail and exit
            bSuccess = False
        Finally
            ' Always return the success flag
            SaveLog = bSuccess
        End Try
        '--------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Logs a ready-made message. A destination outside LogTo leaves the result False.
    ''' </summary>
    Public Function SaveLog(ByVal sInformation As String, ByVal lLotTo As LogTo, _
                           Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information, _
                           Optional ByVal sFileName As String = "", _
                           Optional ByVal sFilePath As String = "", _
                           Optional ByVal bClearFile As Boolean = False) As Boolean

        Dim bSuccess As Boolean = False

        ' Returns:
        ' [True | False] 
        '       [True]: Successful, False: Failed
        Try
            '<!-- Declaration area -------------------------
            Dim sAppName As String = My.Application.Info.ProductName

            '<!-- Build string and save ----------------------
            ' Find our where we want to store this information
            Select Case lLotTo
                Case LogTo.Database
                    bSuccess = LogEx.SaveToDB(sInformation, sAppName)
                Case LogTo.File
                    bSuccess = LogEx.SaveToFile(sInformation, sAppName, sFileName, sFilePath, bClearFile)
                Case LogTo.Log
                    bSuccess = SaveToLog(sInformation, sAppName, EventType)
            End Select
        Catch exc As Exception
            ' We could log this, but will be wise to just ignore because
            ' we are pretty much stuck on what to do.

            ' Simply set the success flag to fail and exit
            bSuccess = False
        Finally
            ' Always return the success flag
            SaveLog = bSuccess
        End Try
        '--------------------------------------------------------------------------
    End Function
#End Region

    ''' <summary>
    ''' The Boolean result is dropped, so a failure to write the file goes unnoticed.
    ''' </summary>
    Public Sub LogException(ByVal exc As Exception)
        ' Simply call SaveLog class and let it use all the default settings
        ' meaning it will write to a file named ExceptionLog.txt that resides
        ' where the .exe file is.
        SaveLog(exc, LogTo.File)
    End Sub

    ''' <summary>
    ''' Writes under an event source named after the product. Registering a new source needs
    ''' administrative rights, and any failure here falls back to the default log file.
    ''' </summary>
    Private Function SaveToLog(ByVal sInformation As String, ByVal sAppName As String, _
                        Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information, _
                        Optional ByVal LogName As String = "Application") As Boolean
        Dim bSuccess As Boolean = False

        ' Returns:
        ' [True | False] 
        '       [True]: Successful, False: Failed
        Try
            '<!-- Write the information to the event log -------------------------
            If Not System.Diagnostics.EventLog.SourceExists(sAppName) Then _
                System.Diagnostics.EventLog.CreateEventSource(sAppName, LogName)
            ' Last bit is the log
            System.Diagnostics.EventLog.WriteEntry(sAppName, sInformation, EventType)

            ' If we get this far everything was successful ...
            bSuccess = True
        Catch exc As Exception
            ' Log the exception to file ...
            bSuccess = False
            ' File logging never routes back to the event log, so this fallback cannot call itself
            ' again.
            SaveLog(exc, LogTo.File, EventLogEntryType.Information, "")
        Finally
            ' Always return the success flag
            SaveToLog = bSuccess
        End Try
        '--------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Appends one entry and creates the file if it is absent. Empty path and name give &lt;app
    ''' dir&gt;\ExceptionLog.txt, and a name alone gives &lt;app dir&gt;\name. A path of "C:\Logs"
    ''' with the name "err.txt" gives "C:\Logs\err.txt", and a path alone "C:\Logs\ExceptionLog.txt". A
    ''' path or name of only whitespace counts as empty.
    ''' </summary>
    Private Function SaveToFile(ByVal sInformation As String, ByVal sAppName As String, _
                         Optional ByVal sFileName As String = "", _
                         Optional ByVal sFilePath As String = "", _
                         Optional ByVal bClearFile As Boolean = False) As Boolean
        Dim bSuccess As Boolean = False
        Dim swWriter As System.IO.StreamWriter = Nothing

        ' Returns:
        ' [True | False] 
        '       [True]: Successful, False: Failed
        Try
            '<!-- Write the information to file -------------------------
            ' First check to see if a file "path" was passed in
            If sFilePath.Trim.Length = 0 Then
                ' If no file NAME was passed either use the default
                ' file name located where the application resides
                If sFileName.Trim.Length = 0 Then
                    ' Set our default file path and name
                    sFilePath = My.Application.Info.DirectoryPath & "\ExceptionLog.txt"
                Else
                    ' Set our default file path
                    sFilePath = My.Application.Info.DirectoryPath & "\" & sFileName
                End If
            Else
                ' Add the file name, or the default one, to the end of the file path
                sFilePath = sFilePath & "\" & If(sFileName.Trim.Length = 0, "ExceptionLog.txt", sFileName)
            End If

            ' Should we delete the file to start out?
            If bClearFile AndAlso System.IO.File.Exists(sFilePath) Then System.IO.File.Delete(sFilePath)

            ' Open our appending file
            swWriter = New System.IO.StreamWriter(sFilePath, True)

            ' Write the information
            With swWriter
                ' Each entry is four lines plus a blank line. The date uses the current culture's
                ' format.
                .WriteLine("App: " & sAppName)
                .WriteLine("Date: " & CStr(Now()))
                .WriteLine("Info: " & sInformation)
                .WriteLine("----------------------------------------" & vbNewLine)
                ' Closing flushes the buffered text to the file.
                .Close()
                .Dispose()
            End With

            '<!-Destroy objects -------------------------------------------------
            swWriter = Nothing

            ' If we get this far everything was successful ...
            bSuccess = True
        Catch exc As Exception
            ' We could log this, but will be wise to just ignore because
            ' we are pretty much stuck on what to do.

            ' Simply set the success flag to fail and exit
            bSuccess = False
        Finally
            ' A write that failed leaves the writer open; release it.
            If swWriter IsNot Nothing Then swWriter.Dispose()
            ' Always return the success flag
            SaveToFile = bSuccess
        End Try
        '--------------------------------------------------------------------------
    End Function

    Private Function SaveToDB(ByVal sInformation As String, ByVal sAppName As String) As Boolean
        Dim bSuccess As Boolean = False

        ' Returns:
        ' [True | False] 
        '       [True]: Successful, False: Failed
        Try

        Catch exc As Exception
            ' We could now save the error to file, so let's do that
            bSuccess = False
            SaveLog(exc, LogTo.File, EventLogEntryType.Information, "")
        Finally
            ' Always return the success flag
            SaveToDB = bSuccess
        End Try
        '--------------------------------------------------------------------------
    End Function

    Public Function SaveToEmail(ByVal sSubject As String, ByVal sBody As String) As Boolean
        Dim bSuccess As Boolean = False

        ' Returns:
        ' [True | False] 
        '       [True]: Successful, False: Failed
        Try

        Catch exc As Exception
            bSuccess = False
        Finally
            ' Always return the success flag
            SaveToEmail = bSuccess
        End Try
        '--------------------------------------------------------------------------
    End Function

End Module
