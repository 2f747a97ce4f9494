Partial Public Class Finder

    ''' <summary>
    ''' The genres found are handed to frmForm.AddGenres.
    ''' </summary>
    Public Sub New(ByVal frmForm As frmMain)
        Try
            mForm = frmForm
            mdltAddGenres = AddressOf mForm.AddGenres
            maryData = New ArrayList
        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub

End Class
