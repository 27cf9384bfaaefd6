Option Strict On
Option Explicit On
Option Infer Off

Imports Lanterex20.Data.Core
Imports System.IO
Imports System.Text

''' <summary>
''' In questo esempio si esportano i Clienti in un file di testo in formato CSV
''' (Comma Separated Values, campi separati da virgola).
''' </summary>
Public Class Esportare1

    Private m_anagrafiche As System.Data.DataView

    Private m_destinationPath As String = "export.txt"

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Dim dp As Lanterex20.Data.TurboDB.TurboDbDataProvider = MainForm.DataProvider

        If dp IsNot Nothing Then
            m_anagrafiche = dp.GetData(DataKeys.Anagrafiche)
        End If

        m_destinationPath = Path.Combine(My.Application.Info.DirectoryPath, "export.txt")

        btnOpen.Enabled = False

    End Sub


    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click

        ' The filter is set on the view itself and stays on it after the export.
        m_anagrafiche.RowFilter = "IsCliente = True"
        ' The open button stays disabled until an export completes without an exception.
        btnOpen.Enabled = False

        Dim writer As StreamWriter

        Try
            ' False overwrites any existing file instead of appending to it.
            writer = New StreamWriter(m_destinationPath, False)
        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'apertura del file di output: " & ex.Message, ex)
        End Try

        Try

            Dim count As Integer = 0

            lblStato.Text = "Esportazione clienti in corso..."
            ' Refresh repaints the label right away, because the loop runs on the UI thread and no
            ' paint messages are processed until the handler returns.
            lblStato.Refresh()

            For Each row As DataRowView In m_anagrafiche

                Dim line As New StringBuilder

                line.Append(row("RagioneSociale1").ToString())
                ' RagioneSociale2, when present, is joined to RagioneSociale1 with a space, so
                ' both share the first field, quoted as one where needed.
                If Not String.IsNullOrEmpty(row("RagioneSociale2").ToString()) Then
                    line.Append(" " & row("RagioneSociale2").ToString())
                End If
                line = New StringBuilder(Esportare2.Campo(line.ToString(), ","c))
                line.Append(","c)
                line.Append(Esportare2.Campo(row("indirizzo").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Località").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("CAP").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Provincia").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Email").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Telefono1").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Telefono2").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Fax").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("Note").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("NoteImportanti").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("PartitaIVA").ToString(), ","c) & ",")
                line.Append(Esportare2.Campo(row("CodiceFiscale").ToString(), ","c) & ",")

                ' Only the last separator goes, so a row with no PartitaIVA and no CodiceFiscale
                ' still has its 13 fields, the last two empty.
                writer.WriteLine(line.ToString(0, line.Length - 1))

                count += 1
                lblStato.Text = "Esportato cliente n° " & count.ToString
                lblStato.Refresh()

            Next

            lblStato.Text = String.Format("Esportati {0} clienti nel file {1}.", count, m_destinationPath)
            lblStato.Refresh()

            MessageBox.Show(lblStato.Text, "Export completato.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            btnOpen.Enabled = True

        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'esportazione dei dati: " & ex.Message, ex)
        Finally
            If writer IsNot Nothing Then
                writer.Close()
                writer.Dispose()
            End If
        End Try

    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click

        If Not String.IsNullOrEmpty(m_destinationPath) Then
            ' Opens the file with the program associated with .txt files.
            Process.Start(m_destinationPath)
        End If

    End Sub

End Class
