''' <summary>
''' Holds one media file's location, tag text, length and numeric attributes, plus a selection flag,
''' as a plain data object. Each property reads and writes its own private field directly, with no
''' validation, trimming or conversion. Most string fields start empty, but file path, file name and
''' title start as Nothing, so callers must allow for that before using them. Numeric fields start
''' at zero, and Selected starts true, so new items count as chosen until cleared.
''' </summary>
Public Class MediaInfo : Inherits DJT2Base

#Region " Private Variables "
    ''' <summary>
    ''' Starts as Nothing rather than empty, so string calls on FilePath fail until it is assigned.
    ''' </summary>
    Private msFilePath As String
    Private msFileName As String
    Private miParentPlays As Int16 = 0
    Private msArtist As String = ""
    ''' <summary>
    ''' Like the path and name fields, the title has no default, so an unset Title reads as Nothing.
    ''' </summary>
    Private msTitle As String
    Private msAlbum As String = ""
    Private msComposer As String = ""
    ''' <summary>
    ''' The year is kept as text, so an unknown year can stay empty instead of being a zero.
    ''' </summary>
    Private msYear As String = ""
    ''' <summary>
    ''' Zero is the only default length, which no assignment here changes.
    ''' </summary>
    Private mdLength As Double = 0
    Private msGenre As String = ""
    Private msKey As String = ""
    ''' <summary>
    ''' Int16 caps BPM at 32767, so a caller converting a larger number to pass to the setter gets
    ''' an overflow.
    ''' </summary>
    Private miBPM As Int16 = 0
    ''' <summary>
    ''' Same Int16 range limit as BPM; zero means nothing has been assigned.
    ''' </summary>
    Private miBitrate As Int16 = 0
    ''' <summary>
    ''' Gain is stored as text, so any numeric use needs parsing by the caller.
    ''' </summary>
    Private msGain As String = ""
    Private msComment As String = ""
    ''' <summary>
    ''' Defaults to true, matching the selection default in Genre.
    ''' </summary>
    Private mbSelected As Boolean = True
#End Region

#Region " Properties "
    Public Property FilePath() As String
        Get
            Return msFilePath
        End Get
        Set(ByVal value As String)
            msFilePath = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return msFileName
        End Get
        Set(ByVal value As String)
            msFileName = value
        End Set
    End Property

    Public Property ParentPlays() As Int16
        Get
            Return miParentPlays
        End Get
        Set(ByVal value As Int16)
            miParentPlays = value
        End Set
    End Property

    Public Property Artist() As String
        Get
            Return msArtist
        End Get
        Set(ByVal value As String)
            msArtist = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return msTitle
        End Get
        Set(ByVal value As String)
            msTitle = value
        End Set
    End Property

    Public Property Album() As String
        Get
            Return msAlbum
        End Get
        Set(ByVal value As String)
            msAlbum = value
        End Set
    End Property

    Public Property Composer() As String
        Get
            Return msComposer
        End Get
        Set(ByVal value As String)
            msComposer = value
        End Set
    End Property

    Public Property Year() As String
        Get
            Return msYear
        End Get
        Set(ByVal value As String)
            msYear = value
        End Set
    End Property

    Public Property Length() As Double
        Get
            Return mdLength
        End Get
        Set(ByVal value As Double)
            mdLength = value
        End Set
    End Property

    Public Property Genre() As String
        Get
            Return msGenre
        End Get
        Set(ByVal value As String)
            msGenre = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return msKey
        End Get
        Set(ByVal value As String)
            msKey = value
        End Set
    End Property

    Public Property Bitrate() As Int16
        Get
            Return miBitrate
        End Get
        Set(ByVal value As Int16)
            miBitrate = value
        End Set
    End Property

    Public Property BPM() As Int16
        Get
            Return miBPM
        End Get
        Set(ByVal value As Int16)
            miBPM = value
        End Set
    End Property

    Public Property Gain() As String
        Get
            Return msGain
        End Get
        Set(ByVal value As String)
            msGain = value
        End Set
    End Property

    Public Property Comment() As String
        Get

            Return msComment
        End Get
        Set(ByVal value As String)
            msComment = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return mbSelected
        End Get
        Set(ByVal value As Boolean)
            mbSelected = value
        End Set
    End Property

#End Region


End Class
