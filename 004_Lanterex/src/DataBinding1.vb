' Shows the data for DataKeys.Clienti in a grid and lets four checkboxes narrow its rows. The
' constructor binds the grid once. ApplyFilter then rebuilds the row filter on every checkbox
' click, treating the bound source as a DataView.
Imports Lanterex20.Data.Core
Public Class DataBinding1

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        Me.DataGridView1.DataSource = MainForm.DataProvider.GetData(DataKeys.Clienti)

    End Sub

    Private Sub ApplyFilter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClienti.Click, chkFornitori.Click, chkAgenti.Click, chkVettori.Click
        Cursor.Current = Cursors.WaitCursor
        Dim sb As New System.Text.StringBuilder
        If chkClienti.Checked Then sb.Append("IsCliente = True OR ")
        If chkFornitori.Checked Then sb.Append("IsFornitore = True OR ")
        If chkAgenti.Checked Then sb.Append("IsAgente = True OR ")
        If chkVettori.Checked Then sb.Append("IsVettore = True")

        Dim dv As Data.DataView = DataGridView1.DataSource
        ' TrimEnd removes trailing spaces, 'O' and 'R' characters, so "IsCliente = True OR "
        ' becomes "IsCliente = True". With nothing checked, the filter is empty.
        dv.RowFilter = sb.ToString.TrimEnd(" OR ".ToCharArray)
        Cursor.Current = Cursors.Default
    End Sub

End Class
