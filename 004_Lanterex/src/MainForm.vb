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

    Private Shared ReadOnly Screens As Type() = {GetType(Consultare), GetType(Aggiungere), GetType(Modificare), GetType(DataBinding1), GetType(DataBinding2),
                                                 GetType(Esportare1), GetType(Esportare2), GetType(Importare1), GetType(Importare2)}

    Public Sub New()
        InitializeComponent()
        For Each screen As Type In Screens
            Dim button As New Button With {.Text = screen.Name, .Tag = screen, .Size = New Drawing.Size(120, 30)}
            AddHandler button.Click, AddressOf ShowScreen
            panelScreens.Controls.Add(button)
        Next
    End Sub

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

    Private Sub ShowScreen(sender As Object, e As EventArgs)
        Using screen = CType(Activator.CreateInstance(CType(CType(sender, Button).Tag, Type)), Form)
            screen.ShowDialog(Me)
        End Using
    End Sub

End Class
