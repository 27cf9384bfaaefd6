Imports System.IO
Imports Lanterex20.Data.Core
Imports Lanterex20.Data.TurboDB

''' <summary>
''' The program's start: opens the data provider on the folder "Dati" beside the program and shows
''' one button a screen. Every screen reads and saves through MainForm.DataProvider.
''' </summary>
Public Class MainForm

    ''' <summary>The provider of the active company, set when MainForm loads.</summary>
    Public Shared Property DataProvider As TurboDbDataProvider

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim folder = Path.Combine(My.Application.Info.DirectoryPath, "Dati")
        DataProvider = OpenData(folder)
        lblDati.Text = String.Format("Azienda: {0}" & vbCrLf & "Dati: {1}", DataProvider.ConfigDataSet.Aziende.Rows.Find(DataProvider.ActiveCompanyId)("Nome"), folder)
    End Sub

    ''' <summary>
    ''' A provider on the databases of the folder, on its first company; a folder without any
    ''' company gets one first.
    ''' </summary>
    Public Shared Function OpenData(folder As String) As TurboDbDataProvider
        Dim provider As New TurboDbDataProvider With {.Database = folder}
        Dim aziende = provider.ConfigDataSet.Aziende
        If aziende.Rows.Count = 0 Then provider.AddCompany("Azienda", Nothing, Nothing)
        provider.ActiveCompanyId = CInt(aziende.Rows(0)("Id"))
        Return provider
    End Function

    Private Sub btnConsultare_Click(sender As Object, e As EventArgs) Handles btnConsultare.Click
        Using screen As New Consultare
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnAggiungere_Click(sender As Object, e As EventArgs) Handles btnAggiungere.Click
        Using screen As New Aggiungere
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnModificare_Click(sender As Object, e As EventArgs) Handles btnModificare.Click
        Using screen As New Modificare
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnDataBinding1_Click(sender As Object, e As EventArgs) Handles btnDataBinding1.Click
        Using screen As New DataBinding1
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnDataBinding2_Click(sender As Object, e As EventArgs) Handles btnDataBinding2.Click
        Using screen As New DataBinding2
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnEsportare1_Click(sender As Object, e As EventArgs) Handles btnEsportare1.Click
        Using screen As New Esportare1
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnEsportare2_Click(sender As Object, e As EventArgs) Handles btnEsportare2.Click
        Using screen As New Esportare2
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnImportare1_Click(sender As Object, e As EventArgs) Handles btnImportare1.Click
        Using screen As New Importare1
            screen.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnImportare2_Click(sender As Object, e As EventArgs) Handles btnImportare2.Click
        Using screen As New Importare2
            screen.ShowDialog(Me)
        End Using
    End Sub

End Class
