''' <summary>
''' Holds a genre name and a selection flag that starts true, so every new genre counts as chosen;
''' the genre dialog matches names case-insensitively when updating Selected.
''' </summary>
Public Class Genre : Inherits DJT2Base

    ' fields
    Private msName As String = ""
    Private mbSelected As Boolean = True


    ' Properties
    Public Property Name() As String
        Get
            Return msName
        End Get
        Set(ByVal value As String)
            msName = value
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

End Class
