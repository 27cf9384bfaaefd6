Imports Lanterex20.Data.Core
Imports Lanterex20.Data.TurboDB

Public Class Modificare
  Private m_articoli As DataView
  Private m_articolo As DataRowView

	'-----------------------------------------------------------------------------------------------------	
	Public Sub New()
		InitializeComponent()
    ' With no DataProvider this stays Nothing, and loading only beeps.
    m_articoli = MainForm.DataProvider?.GetData(DataKeys.Articoli)
  End Sub

  '-----------------------------------------------------------------------------------------------------	
  'Riempimento della lista degli articoli
  Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
    'Carica la lista degli articoli
    Cursor.Current = Cursors.WaitCursor
    If m_articoli Is Nothing Then
      Beep()
      Return
    End If
    FillListBox()

    'Prepara l'utilizzo dei bottoni
    gbArticoli.Enabled = True
    ' Selecting an item raises SelectedIndexChanged, which sets m_articolo before Edit or Delete
    ' can use it.
    If listArticoli.Items.Count > 0 Then listArticoli.SelectedIndex = 0
    listArticoli.Focus()
    btnEdit.Select()
    Cursor.Current = Cursors.Default
  End Sub
	
	'-----------------------------------------------------------------------------------------------------	
	Private Sub listArticoli_DoubleClick(sender As Object, e As EventArgs) Handles listArticoli.DoubleClick
		'Doppio click, intrpreta come "modifica"
		btnEdit.PerformClick()
	End Sub
	
	'-----------------------------------------------------------------------------------------------------	
	Private Sub listArticoli_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listArticoli.SelectedIndexChanged
		If listArticoli.SelectedIndex < 0 Then Return
		' The list index is used directly as the view index. This holds because FillListBox adds
		' the rows in view order.
		m_articolo = m_articoli(listArticoli.SelectedIndex)
    editCodice.Text = CStr(m_articolo!Codice)
    editNome.Text = CStr(m_articolo!Nome)
  End Sub
	
	'-----------------------------------------------------------------------------------------------------	
	Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
		'Prepara a modificare i dati
		' With no article in the list (none loaded, or the last one deleted) there is nothing to edit.
		If m_articolo Is Nothing Then Return
		gbArticoli.Enabled = False
		' Loading and saving are locked while editing, so the list cannot be refilled under the
		' row being edited.
		btnLoad.Enabled = False
		btnUpdate.Enabled = False
		gbEdit.Enabled = True
    editCodice.Focus()
    btnOk.Select()
  End Sub
	
	'-----------------------------------------------------------------------------------------------------	
	Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
		'Modifichiamo la riga della tabella!
		m_articolo.BeginEdit()
    ' Both fields are committed together at EndEdit.
    m_articolo!Codice = editCodice.Text
    m_articolo!Nome = editNome.Text
    m_articolo.EndEdit()
    'Aggiorniamo la lista
    Dim position As Integer = listArticoli.SelectedIndex
    FillListBox()
    ' FillListBox cleared the list and the boxes. Setting the index again raises
    ' SelectedIndexChanged, which reloads m_articolo and the boxes.
    listArticoli.SelectedIndex = position
    gbEdit.Enabled = False
		gbArticoli.Enabled = True
		btnLoad.Enabled = True
    btnUpdate.Enabled = True
		listArticoli.Focus()
		btnEdit.Select()
	End Sub
	
	'-----------------------------------------------------------------------------------------------------	
	Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
		'Consentiamo all'utente di eliminare questo record
		If m_articolo Is Nothing Then Return
		If MessageBox.Show(String.Format("Confermi eliminazione di {0}", listArticoli.Text), "Elimina", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.OK Then
      Dim position As Integer = listArticoli.SelectedIndex
      ' Delete only marks the row as deleted. The view then drops it, so list positions still
      ' match view positions after the refill.
      m_articolo.Delete()
      ' The deleted row is no article to edit or delete; selecting a remaining item sets the next.
      m_articolo = Nothing
      FillListBox()
      If listArticoli.Items.Count > 0 Then
        ' Keep the same position, or move to the new last item when the last one was deleted. For
        ' example, with 5 items, deleting index 4 selects index 3.
        If position <= listArticoli.Items.Count - 1 Then
          listArticoli.SelectedIndex = position
        Else
          listArticoli.SelectedIndex = listArticoli.Items.Count - 1
        End If
      End If
    End If
  End Sub

  '-----------------------------------------------------------------------------------------------------	
  'Aggiorna il database
  Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
    Try
      MainForm.DataProvider.UpdateCompany(DataKeys.Articoli, False)
      MessageBox.Show("Database aggiornato con le ultime modifiche.", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
    Catch ex As Exception
      MessageBox.Show("Si è verificato un errore durante l'aggiornamento del database.", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      ' The message is the handling; nothing is rethrown from the click event.
    End Try
  End Sub

  '-----------------------------------------------------------------------------------------------------	
  'Riempie la lista con i tutti gli articoli
  Private Sub FillListBox()
    'Carica la lista degli articoli
    listArticoli.BeginUpdate()
    listArticoli.Items.Clear()
    For Each row As DataRowView In m_articoli
      listArticoli.Items.Add(row("Codice").ToString & " - " & row("Nome").ToString)
    Next
    listArticoli.EndUpdate()
    'Svuota i campi dove andrà contenuto il record
    editCodice.Text = String.Empty
    editNome.Text = String.Empty
  End Sub
End Class
