Option Strict On
Option Explicit On

Imports Lanterex20.Data.Core
Imports Lanterex20.Data.TurboDB

Public Class Importare1

    Private m_articoli As DataView
    Private m_importFile As String = "articoli.txt"

    Public Sub New()

        InitializeComponent()

        Dim provider As TurboDbDataProvider = MainForm.DataProvider
        If provider IsNot Nothing Then
            ' m_articoli is only loaded when a provider exists.
            m_articoli = provider.GetData(DataKeys.Articoli)
        End If

    End Sub

    Private Sub btnImport(sender As Object, e As EventArgs) Handles Button1.Click

        lblStato.Text = "Import in corso..."
        lblStato.Refresh()
        'Sennò non aggiorna la label (aspetta dopo tutto il codice di btnImport che Windows finisca
        '  per fargli ridisegnare lo stato)

        'Legge il file degli articoli da importare (con path, se c'è):
        Dim reader As System.IO.StreamReader
        Try
            reader = New System.IO.StreamReader(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "articoli e prezzi.txt"))
        Catch ex As Exception
            Throw New System.IO.FileNotFoundException("Non è stato possibile aprire il file di input", ex)
        End Try

        ' Find searches the sort key, so Sort must be "Codice" before the loop. Find gives -1 when
        ' there is no match.
        m_articoli.Sort = "Codice"
        Dim delimiter As Char = ","c

        'Legge le linee del file di input:
        Dim fields As String()
        Dim code As String
        Dim row As DataRowView
        Dim position As Integer
        Dim added As Integer = 0
        Dim updated As Integer = 0
        Try
            While reader.Peek <> -1

                'Effettua lo split della linea letta:
                fields = reader.ReadLine.Split(delimiter)
                ' Field 0 is Codice and field 1 is Nome. Further fields are ignored, and a line
                ' without a comma fails on fields(1).
                code = fields(0)

                'Individua l'articolo da aggiornare (se presente):
                position = m_articoli.Find(code)
                If position = -1 Then
                    'Aggiunge un nuovo articolo:
                    added += 1
                    ' After EndEdit the new row is found by later Find calls, so a code repeated
                    ' in the file is added once and then counted as updated.
                    row = m_articoli.AddNew()
                Else
                    'Carica l'articolo presente:
                    row = m_articoli.Item(position)
                    updated += 1
                End If

                'Aggiorna i campi dell'articolo:
                row.BeginEdit()
                row("Codice") = fields(0)
                row("Nome") = fields(1)
                ' Stored as a short date string in the current culture. Only a new article gets
                ' them: an existing one keeps its date and units.
                If position = -1 Then
                    row("DataInserimento") = Now.ToShortDateString
                    row("UMMovimenti") = "N"
                    row("UMInventario") = row("UMMovimenti")
                End If
                row.EndEdit()

            End While
            reader.Close()
            reader.Dispose()

            'Feedback all'utente:
            lblStato.Text = String.Format("Import completato.", added, updated)
            lblStato.Refresh()

        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'import degli articoli.", ex)
        Finally
            ' Also when a line fails, so the input file is not left open.
            reader.Close()
        End Try

        'Aggiorniamo il database:
        Try
            ' Nothing is saved until the whole file has been read.
            MainForm.DataProvider.UpdateCompany(DataKeys.Articoli, False)
            lblStato.Text = String.Format("Aggiornamento database completato. {0} records aggiunti; {1} records aggiornati.", added, updated)
            lblStato.Refresh()
        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'aggiornamento del database aziendale.", ex)
        End Try

    End Sub

End Class
