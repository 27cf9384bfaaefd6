' Lists every DataKeys member so the user can pick one and load its data into the grid. The
' selected key is kept in m_dataKey so that btnUpdate knows which table to save. The list stays
' empty until btnStart is clicked.
Imports Lanterex20.Data.Core
Public Class DataBinding2

    Private m_dataKey As DataKeys?

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        listTabelle.Items.Clear()
        Dim item As ListViewItem
        Dim Tabella As Integer
        ' Each enum value is read as an Integer, then stored in the item's Tag. It is cast back to
        ' DataKeys on selection.
        For Each Tabella In [Enum].GetValues(GetType(DataKeys))
            item = listTabelle.Items.Add([Enum].GetName(GetType(DataKeys), Tabella))
            item.Tag = Tabella
        Next
    End Sub

    Private Sub listTabelle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listTabelle.SelectedIndexChanged
        ' Clearing the list in btnStart also raises this event, with no selected items.
        If listTabelle.SelectedItems.Count > 0 Then
            Cursor.Current = Cursors.WaitCursor
            m_dataKey = CType(listTabelle.SelectedItems(0).Tag, DataKeys)
            DataGridView1.DataSource = MainForm.DataProvider.GetData(m_dataKey)
            Cursor.Current = Cursors.Default
        Else
            ' No table is chosen, so btnUpdate saves none.
            m_dataKey = Nothing
        End If
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' Sends the key of the table selected in the list, if any.
        If m_dataKey.HasValue Then MainForm.DataProvider.UpdateCompany(m_dataKey.Value, False)
        ' This refetch runs even when no table was selected.
        MainForm.DataProvider.Refetch()
    End Sub

    Private Sub btnRefetch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefetch.Click
        MainForm.DataProvider.Refetch()
    End Sub

End Class
