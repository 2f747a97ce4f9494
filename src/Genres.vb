''' <summary>
''' Edits the Genre objects in the caller's GenreList. GenreList must be set before the form loads,
''' because Load walks it.
''' </summary>
Public Class Genres

    ' This genre list needs to be defined as a collection
    ' and passed into the form so it can update as needed.

    ' Properties
    Private maryGenres As ArrayList
    Public Property GenreList() As ArrayList
        Get
            Return maryGenres
        End Get
        Set(ByVal value As ArrayList)
            Me.maryGenres = value
        End Set
    End Property

    ' Private variables
    Private mbLoading As Boolean = True

    ' Dialog form events
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' Set the DialogResult for the OK click event
            Me.DialogResult = Windows.Forms.DialogResult.OK

            ' Close the dialog
            Me.Close()
        Catch exc As Exception
            LogEx.LogException(exc)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            ' Set the DialogResult for the Cancel click event
            Me.DialogResult = DialogResult.Cancel

            ' Close the dialog
            Me.Close()
        Catch exc As Exception
            LogEx.LogException(exc)
        End Try
    End Sub

    ' Form Control Events
    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        SelectGenres(True)
    End Sub

    Private Sub cmdUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnselectAll.Click
        SelectGenres(False)
    End Sub

    ' Genre List checkbox event
    Private Sub lstGenres_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstGenres.ItemCheck
        Try
            If Not mbLoading Then
                Dim iGenre As Int16
                Dim Genre As Genre
                ' Genres are matched by upper-cased name, so the match ignores case. With
                ' duplicate names only the first one is updated.
                Dim sGenre As String = lstGenres.Items(e.Index).ToString.ToUpper

                ' Find the genre object for the checked item
                For iGenre = 0 To maryGenres.Count - 1
                    Genre = CType(maryGenres(iGenre), Genre)
                    If Genre.Name.ToUpper = sGenre Then
                        ' NewValue is a CheckState. Unchecked gives False, while Checked and
                        ' Indeterminate both give True.
                        Genre.Selected = CBool(e.NewValue)
                        maryGenres(iGenre) = Genre
                        Exit For
                    End If
                Next
                Genre = Nothing
            End If
        Catch exc As Exception
            LogEx.LogException(exc)
        End Try
    End Sub

    ' User defined functions
    Private Sub GenreList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim iGenres As Int16
            Dim Genre As Genre

            ' Set the cursor
            Cursor = Windows.Forms.Cursors.WaitCursor

            ' Let's get loading!
            For iGenres = 0 To maryGenres.Count - 1
                Genre = CType(maryGenres(iGenres), Genre)
                ' Rows are added in GenreList order, which SelectGenres relies on.
                lstGenres.Items.Add(Genre.Name, Genre.Selected)
            Next
        Catch exc As Exception
            LogEx.LogException(exc)
        Finally
            ' This is cleared in Finally, so check handling starts even if loading fails part way.
            mbLoading = False
            Cursor = Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub SelectGenres(ByVal bSelected As Boolean)
        Try
            Dim iGenre As Int16
            Dim Genre As Genre

            Cursor = Windows.Forms.Cursors.WaitCursor

            For iGenre = 0 To lstGenres.Items.Count - 1
                lstGenres.SetItemChecked(iGenre, bSelected)

                ' This assumes list rows and maryGenres share index order, which Load sets up.
                ' SetItemChecked also raises ItemCheck, which already updates the same genre by
                ' name.
                Genre = CType(maryGenres(iGenre), Genre)
                Genre.Selected = bSelected
                maryGenres(iGenre) = Genre
            Next

        Catch exc As Exception
            LogEx.LogException(exc)
        Finally
            Cursor = Windows.Forms.Cursors.Default
        End Try
    End Sub

End Class
