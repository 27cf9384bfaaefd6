' Lets the user view the geographic areas held by the data provider and add new ones. The
' constructor caches a DataView of the areas. btnLoad copies each row's Nome into listAree. btnAdd
' appends a row to that same view and to the list. btnUpdate then calls the provider with the same
' data key.
Imports System.Data
Imports Lanterex20.Data.Core
Imports Lanterex20.Data.TurboDB

Public Class Aggiungere

    Private m_areeGeografiche As DataView

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim provider As TurboDbDataProvider = MainForm.DataProvider
        If provider IsNot Nothing Then
            ' The view is fetched only when MainForm already has a provider; otherwise it stays
            ' Nothing, which btnLoad checks before filling the list.
            m_areeGeografiche = provider.GetData(DataKeys.ZoneGeografiche)
        End If
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Cursor.Current = Cursors.WaitCursor
        If m_areeGeografiche Is Nothing Then
            Beep()
            Exit Sub
        End If

        ' BeginUpdate and EndUpdate suspend repainting so the list is redrawn once after all names
        ' are added.
        listAree.BeginUpdate()
        listAree.Items.Clear()
        For Each area As DataRowView In m_areeGeografiche
            listAree.Items.Add(area("Nome").ToString)
        Next
        listAree.EndUpdate()
        gbAree.Enabled = True
        ' The first item is selected only when the list is non-empty, which avoids an out-of-range
        ' index on an empty view.
        If listAree.Items.Count > 0 Then listAree.SelectedIndex = 0
        listAree.Focus()
        btnAdd.Select()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' Chiede il nome della nuova Area Geografica
        Dim s = InputBox("Indicare il nome della nuova Area Geografica", "Nuova Area Geografica")
        ' InputBox returns an empty string on Cancel, so a cancelled dialog and an empty entry
        ' both add nothing.
        If Not String.IsNullOrEmpty(s) Then
            Dim newRow = m_areeGeografiche.AddNew()
            newRow.BeginEdit()
            newRow("Nome") = s
            newRow.EndEdit()
            listAree.Items.Add(s)
            listAree.SelectedIndex = listAree.Items.Count - 1
        End If
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Try
            ' Aggiorna l'azienda corrente
            MainForm.DataProvider.UpdateCompany(DataKeys.ZoneGeografiche, False)
            MessageBox.Show("Database aggiornato con le ultime modifiche.", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Si è verificato un errore durante l'aggiornamento del database.", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' The warning is the handling; nothing is rethrown from the click event.
        End Try
    End Sub
End Class
