Imports Lanterex
Imports Lanterex20.Data.Core
Imports Lanterex20.Data.TurboDB

''' <summary>The rules of the program's provider that the screens rest on, over a new folder.</summary>
Public Class TurboDbDataProviderTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own empty folder, deleted in Dispose.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    Private Function Provider(companyId As Integer) As TurboDbDataProvider
        ' Unlike OpenData, this constructs a provider without adding any company. Provider(0) is
        ' used only to read the company list, which every provider of the folder shares.
        Return New TurboDbDataProvider With {.Database = folder, .ActiveCompanyId = companyId}
    End Function

    Private Shared Function Add(view As DataView, ParamArray values As Object()) As DataRowView
        ' The row is added and ended but not saved; the test saves it with UpdateCompany when it
        ' needs to.
        Dim row = view.AddNew()
        For i = 0 To values.Length - 1 Step 2
            row(CStr(values(i))) = values(i + 1)
        Next
        row.EndEdit()
        Return row
    End Function

    <Fact>
    Public Sub OpenDataMakesTheFirstCompanyOnceAndEachCompanyKeepsItsOwnDatabase()
        Dim first = MainForm.OpenData(folder)
        ' The second OpenData finds the company the first one made, and does not add another.
        Assert.Equal(first.ActiveCompanyId, MainForm.OpenData(folder).ActiveCompanyId)
        Assert.Equal(1, first.ConfigDataSet.Aziende.Rows.Count)
        Add(first.GetData(DataKeys.ZoneGeografiche), "Nome", "Nord")
        first.UpdateCompany(DataKeys.ZoneGeografiche, False)

        Dim second = first.AddCompany("Seconda srl", "KEY-2", "IT01234567890")
        Assert.Empty(Provider(second).GetData(DataKeys.ZoneGeografiche))
        Assert.Equal("IT01234567890", Provider(0).ConfigDataSet.Aziende.Rows.Find(second)("PartitaIVA"))
        ' Each added company gets its own database file, named after its Id, which is why the new
        ' company starts empty.
        Assert.True(File.Exists(Path.Combine(folder, "Azienda" & second & ".db")))

        first.DeleteCompany(second)
        ' Deleting the company removes both its row and its file, while the first company's zone
        ' survives.
        Assert.Null(Provider(0).ConfigDataSet.Aziende.Rows.Find(second))
        Assert.False(File.Exists(Path.Combine(folder, "Azienda" & second & ".db")))
        Assert.Equal("Nord", Provider(first.ActiveCompanyId).GetData(DataKeys.ZoneGeografiche)(0)("Nome"))
    End Sub

    <Fact>
    Public Sub RefetchBringsBackRowsWrittenAndDeletedByAnotherProviderSinceTheLastRead()
        Dim id = MainForm.OpenData(folder).ActiveCompanyId
        Dim a = Provider(id), b = Provider(id)
        Dim kept = Add(a.GetData(DataKeys.Articoli), "Codice", "A1", "Nome", "Vite")
        Add(a.GetData(DataKeys.Articoli), "Codice", "A2", "Nome", "Dado")
        a.UpdateCompany(DataKeys.Articoli, False)
        Dim articoli = b.GetData(DataKeys.Articoli)
        ' A3 stays unsaved in a, so the refetch must keep it as Added while it takes in b's
        ' changes.
        Dim unsaved = Add(a.GetData(DataKeys.Articoli), "Codice", "A3")

        articoli(0)("Nome") = "Vite M6"
        articoli(1).Delete()
        b.UpdateCompany(DataKeys.Articoli, False)
        ' Refetch brings in b's edit to A1 and drops A2, which b deleted.
        a.Refetch()

        Assert.Equal({"A1 Vite M6", "A3 "}, a.GetData(DataKeys.Articoli).Cast(Of DataRowView)().Select(Function(r) r("Codice") & " " & r("Nome")))
        Assert.Equal(DataRowState.Added, unsaved.Row.RowState)
    End Sub

    <Fact>
    Public Sub ANewArticleOrListWhoseIdWasTakenGetsTheNextFreeIdAndItsPricesFollow()
        Dim id = MainForm.OpenData(folder).ActiveCompanyId
        Dim a = Provider(id), b = Provider(id)
        Dim articoloA = Add(a.GetData(DataKeys.Articoli), "Codice", "A")
        ' The price is added through the list's child view, and it is saved only by the Listini
        ' update with True.
        Add(Add(a.GetData(DataKeys.Listini), "Nome", "A").CreateChildView("FK_Listini_ListiniArticoli"), "IdArticolo", articoloA("Id"), "Prezzo", 1D)
        Dim articoloB = Add(b.GetData(DataKeys.Articoli), "Codice", "B")
        Dim listinoB = Add(b.GetData(DataKeys.Listini), "Nome", "B")
        Add(listinoB.CreateChildView("FK_Listini_ListiniArticoli"), "IdArticolo", articoloB("Id"), "Prezzo", 2D)
        For Each p In {a, b}
            p.UpdateCompany(DataKeys.Articoli, False)
            p.UpdateCompany(DataKeys.Listini, True)
        Next

        ' a saves first, taking Id 1 for its article and its list, so b's article and list get the
        ' next free Id, 2.
        Assert.Equal("2 2", articoloB("Id") & " " & listinoB("Id"))
        Dim prezzi = Provider(id).GetData(DataKeys.ListiniArticoli)
        ' b's price follows its parents to 2 and 2, so neither list points at the other's rows.
        Assert.Equal({"1 1 1", "2 2 2"}, prezzi.Cast(Of DataRowView)().Select(Function(r) r("IdListino") & " " & r("IdArticolo") & " " & r("Prezzo")))
    End Sub

End Class
