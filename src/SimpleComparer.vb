' Orders objects by the value of one public property, named by a string and found by reflection,
' for any sort that takes an IComparer.
Imports System.Collections
Imports System.Windows.Forms

Public Class SimpleComparer
    Implements IComparer

    Private msPropertyToSort As String
    Private msoSortOrder As Windows.Forms.SortOrder

    Public Property SortOrder() As Windows.Forms.SortOrder
        Get
            Return msoSortOrder
        End Get
        Set(ByVal Value As Windows.Forms.SortOrder)
            msoSortOrder = Value
        End Set
    End Property

    Public Property PropertyToSort() As String
        Get
            Return msPropertyToSort
        End Get
        Set(ByVal Value As String)
            msPropertyToSort = Value
        End Set
    End Property

    Public Sub New(ByVal sPropertyToSort As String)
        Me.New(sPropertyToSort, Windows.Forms.SortOrder.Ascending)
    End Sub

    Public Sub New(ByVal sPropertyToSort As String, ByVal soSortOrder As Windows.Forms.SortOrder)
        Mybase.new()
        msPropertyToSort = sPropertyToSort
        msoSortOrder = soSortOrder
    End Sub

    ''' <summary>
    ''' The property is taken from x's type and read on both objects, which are compared with
    ''' late-bound = and &gt;. A SortOrder of None makes every pair equal. A missing property, a
    ''' Nothing argument or incomparable values throw, are logged, and 0 is returned.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Try
            Dim xProp As System.Reflection.PropertyInfo = x.GetType().GetProperty(PropertyToSort)

            If (SortOrder = Windows.Forms.SortOrder.None) OrElse (xProp.GetValue(x, Nothing) = xProp.GetValue(y, Nothing)) Then
                Return 0
            ElseIf xProp.GetValue(x, Nothing) > xProp.GetValue(y, Nothing) Then
                If SortOrder = Windows.Forms.SortOrder.Ascending Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                If SortOrder = Windows.Forms.SortOrder.Ascending Then
                    Return -1
                Else
                    Return 1
                End If
            End If
        Catch exp As Exception
            LogEx.LogException(exp)
        End Try
    End Function
End Class
