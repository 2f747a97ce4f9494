''' <summary>
''' Holds one column's settings (name, display order, width and visibility) as plain properties with
''' no validation. A new instance starts with an empty name, order 0, width 100 and visible; Order
''' and Width are Short, so values above 32767 cannot be stored.
''' </summary>
Public Class Fields

    Private msName As String = ""
    Private miOrder As Short = 0
    Private miWidth As Short = 100
    Private mbVisible As Boolean = True

    Public Property Name() As String
        Get
            Return msName
        End Get
        Set(ByVal sValue As String)
            msName = sValue
        End Set
    End Property

    Public Property Order() As Short
        Get
            Return miOrder
        End Get
        Set(ByVal iValue As Short)
            miOrder = iValue
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return mbVisible
        End Get
        Set(ByVal bValue As Boolean)
            mbVisible = bValue
        End Set
    End Property

    Public Property Width() As Short
        Get
            Return miWidth
        End Get
        Set(ByVal iValue As Short)
            miWidth = iValue
        End Set
    End Property
End Class
