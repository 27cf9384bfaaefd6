' Filters the registry records from the data provider by the checked categories and lists each
' match's name, address, locality and province in ListView1, followed by a count.
Imports System.Data
Imports Lanterex20.Data.Core
Imports Lanterex20.Data.TurboDB

Public Class Consultare

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim provider As TurboDbDataProvider = MainForm.DataProvider
        If provider Is Nothing Then
            Beep()
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Applica i filtri Clienti/Fornitori/Agenti/Vettori
        Dim sql As New Text.StringBuilder
        If chkClienti.Checked Then sql.Append("IsCliente = True OR ")
        If chkFornitori.Checked Then sql.Append("IsFornitore = True OR ")
        If chkAgenti.Checked Then sql.Append("IsAgente = True OR ")
        If chkVettori.Checked Then sql.Append("IsVettore = True")

        ' Prende i records
        Dim data = provider.GetData(DataKeys.Anagrafiche)
        ' Each checked box adds a condition ending in " OR ", and TrimEnd strips trailing spaces,
        ' O and R characters. For example, Clienti and Agenti checked give "IsCliente = True OR
        ' IsAgente = True". With no box checked the filter is empty, so every row is shown.
        data.RowFilter = sql.ToString.TrimEnd(" OR ".ToCharArray)

        ' Riempie una listview con i risultati del filtro
        ListView1.Items.Clear()
        Dim row As DataRowView, item As ListViewItem
        For Each row In data
            item = New ListViewItem(row("RagioneSociale1").ToString)
            item.SubItems.Add(row("Indirizzo").ToString)
            item.SubItems.Add(row("Località").ToString)
            item.SubItems.Add(row("Provincia").ToString)

            ListView1.Items.Add(item)
        Next
        ListView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        lblCount.Text = data.Count.ToString & " elementi selezionati."

        Cursor.Current = Cursors.Default
    End Sub
End Class
