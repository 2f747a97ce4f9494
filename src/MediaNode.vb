''' <summary>
''' TreeNode that adds one Int16 value, ParentPlays, which defaults to zero.
''' </summary>
Public Class MediaNode : Inherits TreeNode

    Private miParentPlays As Int16
    Public Property ParentPlays() As Int16
        Get
            Return miParentPlays
        End Get
        Set(ByVal value As Int16)
            miParentPlays = value
        End Set
    End Property

End Class
