''' <summary>
''' A dialog that lets the user reorder, show or hide, and resize a list of Fields held in
''' maryFields, shown in lvwFields with a name column, a width column and a checkbox per row.
''' LoadFields rebuilds the list view from the array, so row index i always refers to maryFields(i),
''' and every handler relies on that. MoveFields swaps the selected entry with a neighbour,
''' exchanges their Order values, then reloads and reselects the row. mbLoading is raised around
''' each rebuild so the ItemChecked handler ignores the checks that LoadFields sets itself. The
''' caller supplies and reads the list through FieldList, and OK or Cancel sets DialogResult.
''' </summary>
Public Class FieldSelection

    ''' <summary>
    ''' Holds Fields objects in display order, and each one maps to the list view row with the same
    ''' index.
    ''' </summary>
    Private maryFields As ArrayList
    ''' <summary>
    ''' True while the list view is being filled, so that setting Checked in LoadFields does not
    ''' write back into Visible through lvwFields_ItemChecked.
    ''' </summary>
    Private mbLoading As Boolean
    
#Region "Public Functions and Properties..."
    ''' <summary>
    ''' Set this before the form loads, because FieldSelection_Load immediately iterates maryFields.
    ''' Edits are written into this same ArrayList as they happen.
    ''' </summary>
    Public Property FieldList() As ArrayList
        Get
            Return maryFields
        End Get
        Set(ByVal value As ArrayList)
            maryFields = value
        End Set
    End Property
#End Region

#Region "Private Functions..."
    ''' <summary>
    ''' A bDirection of 0 swaps the selected field with the next one (down), and any other value
    ''' swaps it with the previous one (up). Only the first selected row moves. For example, with
    ''' row 2 selected and direction 0, entries 2 and 3 trade places and their Order values, the
    ''' list reloads, and row 3 becomes selected.
    ''' </summary>
    Private Sub MoveFields(ByVal bDirection As Byte)
    
        Try
            Me.Cursor = Cursors.WaitCursor
        
            Dim aryFields As ArrayList
            Dim i As Short
            Dim oField As Fields
        
            aryFields = New ArrayList()
        
            For i = 0 To lvwFields.Items.Count - 1
                If lvwFields.Items.Item(i).Selected Then
                    Dim Temp As Fields
                    oField = maryFields(i)
                
                    If bDirection = 0 Then
                        Temp = maryFields(i + 1)
                        maryFields(i + 1) = oField
                        maryFields(i) = Temp
                    Else
                        Temp = maryFields(i - 1)
                        maryFields(i - 1) = oField
                        maryFields(i) = Temp
                    End If

                    ' The two fields trade their Order too, so the export columns follow the move.
                    Dim iOrder As Short = oField.Order
                    oField.Order = Temp.Order
                    Temp.Order = iOrder
                
                    ' Leaving the loop here keeps i at the moved row's old index, which the
                    ' reselect step below needs.
                    Exit For
                End If
            Next
        
            ' The rebuild re-adds every row with its checkbox set, so the flag stops ItemChecked
            ' from treating those as user changes. Finally clears it.
            mbLoading = True
            LoadFields()
        
            ' The moved row is selected at its new position, so repeated clicks keep moving the
            ' same field.
            If bDirection = 0 Then
                lvwFields.Items(i + 1).Selected = True
            Else
                lvwFields.Items(i - 1).Selected = True
            End If
        Catch ex As Exception
            LogEx.LogException(ex)
        Finally
            mbLoading = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Clears the view and adds one row per field in array order. Sub-item 1 shows Width, and the
    ''' checkbox shows Visible.
    ''' </summary>
    Private Sub LoadFields()
        Try
            Dim i As Short
            Dim oField As Fields
        
            i = 0
        
            With lvwFields
                .Items.Clear()
                .CheckBoxes = True
            
                For i = 0 To maryFields.Count - 1
                    oField = maryFields(i)
                
                    .Items.Add(oField.Name)
                    .Items(.Items.Count - 1).SubItems.Add(oField.Width.ToString)
                    .Items(.Items.Count - 1).Checked = oField.Visible
                Next
            End With
        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub
#End Region

#Region "Events..."
    ''' <summary>
    ''' The two columns are added here once, because LoadFields clears only items, not columns.
    ''' </summary>
    Private Sub FieldSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    
        Try
            mbLoading = True
        
            With lvwFields
                .Columns.Add("Field Name", 150)
                .Columns.Add("Field Width", 100)
                .View = View.Details
            End With
        
            LoadFields()
        Catch ex As Exception
            LogEx.LogException(ex)
        Finally
            mbLoading = False
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' Setting DialogResult before Close makes ShowDialog return OK to the caller.
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        Catch ex As Exception
            LogEx.LogException(ex)
        End Try
    End Sub

    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        ' Up passes 1 and down passes 0, matching the bDirection convention of MoveFields.
        MoveFields(1)
    End Sub

    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        MoveFields(0)
    End Sub

    ''' <summary>
    ''' The new width of whichever column was resized is copied into the first selected field's
    ''' Width and shown in its width cell. For example, resizing a column to 120 with row 3 selected
    ''' sets maryFields(3).Width to 120 and the cell to "120". With no selection, nothing changes.
    ''' </summary>
    Private Sub lvwFields_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvwFields.ColumnWidthChanged
    
        Try
            Me.Cursor = Cursors.WaitCursor
        
            Dim i As Short
            Dim nWidth As Short
            Dim oField As Fields
        
            For i = 0 To lvwFields.Items.Count - 1
                If lvwFields.Items.Item(i).Selected Then
                    nWidth = lvwFields.Columns(e.ColumnIndex).Width
                    lvwFields.Items(i).SubItems(1).Text = nWidth.ToString
                
                    oField = maryFields(i)
                    oField.Width = nWidth
                    maryFields(i) = oField
                
                    oField = Nothing
                
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogEx.LogException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Copies a row's checkbox state into Visible of the field with the same index, but only when
    ''' the change did not come from a rebuild.
    ''' </summary>
    Private Sub lvwFields_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwFields.ItemChecked
        Try
            If mbLoading = False Then
                Dim oField As Fields
                oField = maryFields(e.Item.Index)
            
                oField.Visible = e.Item.Checked
                maryFields(e.Item.Index) = oField
                oField = Nothing
            End If
        Catch ex As Exception
            LogEx.LogException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region
End Class
