Imports System.Reflection
Imports Lanterex
Imports Lanterex20.Data.Core

''' <summary>
''' Each test drives a real screen, shown on the display, on MainForm.DataProvider opened over a
''' new folder, and reads back through a second provider what reached the database, or the file.
''' </summary>
Public Class ScreenTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty folder under the
    ''' temp path, and the database files it creates never leak into another test.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Every form opened through Open is kept here so that Dispose can close them, including forms
    ''' a test never closes itself.
    ''' </summary>
    Private ReadOnly forms As New List(Of Form)

    Public Sub New()
        ' DataProvider is Shared, so this one provider is the one every screen of the test reads
        ' and saves through. On the empty folder OpenData first adds a company, so the test starts
        ' with exactly one. Tests that set it to Nothing leave it that way only until the next
        ' test's constructor runs.
        MainForm.DataProvider = MainForm.OpenData(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The forms are disposed first; only then is the folder, with every database file in it,
        ' deleted recursively.
        forms.ForEach(Sub(f) f.Dispose())
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>A second provider on the folder: what it reads is what reached the database.</summary>
    Private Function Saved(key As DataKeys) As DataView
        ' A fresh provider has nothing pending, so rows still unsaved in MainForm.DataProvider do
        ' not show here. OpenData picks the same first company the constructor made.
        Return MainForm.OpenData(folder).GetData(key)
    End Function

    ''' <summary>Saves rows, given as name/value pairs, through a second provider.</summary>
    Private Sub Save(key As DataKeys, ParamArray rows As Object()())
        ' Each array alternates names and values. For example, {"Codice", "A1", "Nome", "Vite"}
        ' sets Codice to A1 and then Nome to Vite. An array of odd length makes values(i + 1) run
        ' past its end.
        Dim provider = MainForm.OpenData(folder)
        For Each values In rows
            Dim row = provider.GetData(key).AddNew()
            For i = 0 To values.Length - 1 Step 2
                row(CStr(values(i))) = values(i + 1)
            Next
            row.EndEdit()
        Next
        ' Only this call writes the new rows to the database. Until it runs, the screen under test
        ' cannot see them through its own provider either.
        provider.UpdateCompany(key, False)
    End Sub

    Private Function Open(Of T As {Form, New})() As T
        Dim form As New T()
        forms.Add(form)
        ' Show, not ShowDialog, returns at once, so the test keeps control. The form's Load
        ' handler still runs here, on first showing.
        form.Show()
        Return form
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' The search covers all descendants and takes the first match. A missing name throws on
        ' index 0, and a control of another type throws on the cast.
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(parent As Control, name As String)
        Find(Of Button)(parent, name).PerformClick()
    End Sub

    ''' <summary>Clicks a tick box as a user does: it toggles and raises Click.</summary>
    Private Shared Sub Tick(parent As Control, name As String)
        ' OnClick is protected, so it is reached by reflection. Setting Checked directly, as some
        ' tests do, changes the box without raising Click, so a screen that reacts only to Click
        ' would not notice.
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Find(Of CheckBox)(parent, name), {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The walk is depth-first, in Controls order, with each parent before its children. A matched
    ''' control is still searched for matches inside it. Callers rely on this order when they take
    ''' the first match or compare a list.
    ''' </summary>
    Private Shared Iterator Function All(Of T As Control)(parent As Control) As IEnumerable(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Yield DirectCast(child, T)
            For Each c In All(Of T)(child)
                Yield c
            Next
        Next
    End Function

    ''' <summary>Runs the action on the next modal dialog once it shows.</summary>
    Private Shared Sub OnNextDialog(action As Action(Of Form))
        ' This is the WinForms timer, so Tick runs on the UI thread. It keeps firing while a
        ' ShowDialog call blocks the test, because the modal loop pumps messages. This is why the
        ' handler must be set up before the click that opens the dialog.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                ' Until a modal form is open, each tick returns and the timer tries again 50 ms
                ' later. A handler set up for a dialog that never comes therefore waits for the
                ' next one.
                If dialog Is Nothing Then Return
                ' The timer is disposed before the action runs, so each call acts on one dialog
                ' only. A dialog that the action itself opens is not caught by this timer.
                timer.Dispose()
                action(dialog)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next message or input box with OK, typing the text first when given.</summary>
    Private Shared Sub AnswerNextDialog(Optional text As String = Nothing)
        OnNextDialog(Sub(dialog)
                         If text IsNot Nothing Then All(Of TextBox)(dialog).First().Text = text
                         ' The test matches either a button whose DialogResult is OK or one
                         ' labelled "OK", so the same helper serves a message box and the
                         ' program's input dialogs.
                         All(Of Button)(dialog).First(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text = "OK").PerformClick()
                     End Sub)
    End Sub

    ''' <summary>Opens the screen with no data provider and clicks its update: it warns and goes on.</summary>
    Private Sub UpdateWithoutProviderWarns(Of T As {Form, New})()
        ' Without a provider the screen's update cannot save. The dialog's title is captured
        ' before it is closed, so it can be checked once the click returns.
        MainForm.DataProvider = Nothing
        Dim form = Open(Of T)()
        Dim title As String = Nothing
        OnNextDialog(Sub(dialog)
                         title = dialog.Text
                         dialog.Close()
                     End Sub)
        Click(form, "btnUpdate")
        ' This assertion is reached only if the click returned after the dialog, rather than
        ' throwing.
        Assert.Equal("Update Error", title)
    End Sub

    <Fact>
    Public Sub MainFormOpensTheDataFolderBesideTheProgramAndEachScreen()
        Dim form = Open(Of MainForm)()
        ' MainForm's Load has just replaced the test's provider with one on the Dati folder beside
        ' the test binaries.
        Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dati"), MainForm.DataProvider.Database)
        Dim opened As New List(Of String)
        ' One handler is registered before each click, and each one records the type name of the
        ' screen that opens and then closes it. The expected list follows the order in which All
        ' returns the buttons.
        For Each button In All(Of Button)(form)
            OnNextDialog(Sub(dialog)
                             opened.Add(dialog.GetType().Name)
                             dialog.Close()
                         End Sub)
            button.PerformClick()
        Next
        Assert.Equal({"Consultare", "Aggiungere", "Modificare", "DataBinding1", "DataBinding2", "Esportare1", "Esportare2", "Importare1", "Importare2"}, opened)
    End Sub

    <Fact>
    Public Sub ConsultareListsTheAnagraficheOfTheTickedKindsWithTheirCount()
        Save(DataKeys.Anagrafiche, {"RagioneSociale1", "Rossi", "Località", "Roma", "IsCliente", True},
             {"RagioneSociale1", "Bianchi", "IsFornitore", True}, {"RagioneSociale1", "Verdi", "IsVettore", True})
        Dim form = Open(Of Consultare)()
        ' Both boxes are unticked without Click being raised; the listing comes only from Button1.
        ' Of the three saved rows, only Rossi, the client, is left.
        Find(Of CheckBox)(form, "chkFornitori").Checked = False
        Find(Of CheckBox)(form, "chkVettori").Checked = False
        Click(form, "Button1")

        Dim list = Find(Of ListView)(form, "ListView1")
        Assert.Equal("Rossi", list.Items.Cast(Of ListViewItem)().Single().Text)
        ' Sub-item 2 carries Località.
        Assert.Equal("Roma", list.Items(0).SubItems(2).Text)
        Assert.Equal("1 elementi selezionati.", Find(Of Label)(form, "lblCount").Text)
    End Sub

    <Fact>
    Public Sub AggiungereAddsAnAreaByNameAndSavesIt()
        Save(DataKeys.ZoneGeografiche, {"Nome", "Nord"})
        Dim form = Open(Of Aggiungere)()
        Click(form, "btnLoad")
        ' The answer to the input dialog is queued before btnAdd opens it; the second answer,
        ' before btnUpdate, is for the message that follows the save.
        AnswerNextDialog("Isole")
        Click(form, "btnAdd")
        AnswerNextDialog()
        Click(form, "btnUpdate")

        Assert.Equal({"Nord", "Isole"}, Find(Of ListBox)(form, "listAree").Items.Cast(Of String)())
        Assert.Equal({"Nord", "Isole"}, Saved(DataKeys.ZoneGeografiche).Cast(Of DataRowView)().Select(Function(r) r("Nome")))
    End Sub

    <Fact>
    Public Sub AggiungereWarnsWithoutCrashingWhenTheUpdateFails()
        UpdateWithoutProviderWarns(Of Aggiungere)()
    End Sub

    <Fact>
    Public Sub ModificareEditsCodiceAndNomeDeletesAnArticleAndSaves()
        Save(DataKeys.Articoli, {"Codice", "A1", "Nome", "Vite"}, {"Codice", "A2", "Nome", "Dado"})
        Dim form = Open(Of Modificare)()
        Click(form, "btnLoad")
        Dim list = Find(Of ListBox)(form, "listArticoli")
        Assert.Equal({"A1 - Vite", "A2 - Dado"}, list.Items.Cast(Of String)())
        ' No article has been selected at this point, and the edit lands on the first one, turning
        ' A1 into B1.
        Click(form, "btnEdit")
        Find(Of TextBox)(form, "editCodice").Text = "B1"
        Find(Of TextBox)(form, "editNome").Text = "Vite M6"
        Click(form, "btnOk")
        list.SelectedIndex = 1
        ' The delete asks for confirmation, so the answer is queued before the click.
        AnswerNextDialog()
        Click(form, "btnDelete")
        AnswerNextDialog()
        Click(form, "btnUpdate")

        Dim articoli = Saved(DataKeys.Articoli)
        Assert.Equal("B1 Vite M6", articoli.Cast(Of DataRowView)().Select(Function(r) r("Codice") & " " & r("Nome")).Single())
        ' A2 was saved second and so has Id 2. Deleting it leaves a row in Cancellazioni naming
        ' the table and that Id.
        Assert.Equal({"Articoli 2"}, Saved(DataKeys.Cancellazioni).Cast(Of DataRowView)().Select(Function(r) r("TableName") & " " & r("IdRecord")))
    End Sub

    <Fact>
    Public Sub ModificareEditsAndDeletesNothingWhenNoArticleIsLeft()
        Save(DataKeys.Articoli, {"Codice", "A1", "Nome", "Vite"})
        Dim form = Open(Of Modificare)()
        Click(form, "btnLoad")
        ' The only article is deleted after confirmation, and the clicks that follow find nothing
        ' to edit or delete.
        AnswerNextDialog()
        Click(form, "btnDelete")
        Click(form, "btnEdit")
        Click(form, "btnOk")
        ' With no article left, Elimina asks nothing: this answer goes to the update's message.
        AnswerNextDialog()
        Click(form, "btnDelete")
        ' A second screen loads over the same shared provider after the delete, so it has nothing
        ' to list, and its edit and OK must also do nothing.
        Dim empty = Open(Of Modificare)()
        Click(empty, "btnLoad")
        Click(empty, "btnEdit")
        Click(empty, "btnOk")
        ' Only this update writes the delete, so until then the article still exists in the
        ' database.
        Click(form, "btnUpdate")

        Assert.Equal(0, Saved(DataKeys.Articoli).Count)
    End Sub

    <Fact>
    Public Sub ModificareWarnsWithoutCrashingWhenTheUpdateFails()
        UpdateWithoutProviderWarns(Of Modificare)()
    End Sub

    <Fact>
    Public Sub DataBinding1ShowsTheAnagraficheUnfilteredByAnotherScreenAndFiltersThemByTheTickBoxes()
        Save(DataKeys.Anagrafiche, {"RagioneSociale1", "Rossi", "IsCliente", True}, {"RagioneSociale1", "Bianchi", "IsFornitore", True})
        Dim consultare = Open(Of Consultare)()
        Find(Of CheckBox)(consultare, "chkFornitori").Checked = False
        Click(consultare, "Button1")
        Dim form = Open(Of DataBinding1)()
        ' The view is taken once, before the tick. The later assertion reads this same object, so
        ' the tick filters the bound view itself rather than binding a new one.
        Dim view = DirectCast(Find(Of DataGridView)(form, "DataGridView1").DataSource, DataView)
        ' Both rows show even though Consultare filtered out the supplier, so that filter does not
        ' carry over to this screen.
        Assert.Equal(2, view.Count)
        Tick(form, "chkFornitori")

        Assert.Equal("Rossi", view.Cast(Of DataRowView)().Single()("RagioneSociale1"))
    End Sub

    <Fact>
    Public Sub DataBinding2ShowsTheChosenTableSavesItsEditsAndRefetches()
        Save(DataKeys.Articoli, {"Codice", "A1", "Nome", "Vite"})
        Dim form = Open(Of DataBinding2)()
        Click(form, "btnStart")
        Dim tables = Find(Of ListView)(form, "listTabelle")
        Assert.Equal([Enum].GetNames(GetType(DataKeys)), tables.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        ' The enum value is used as the item index. It matches the position only while DataKeys is
        ' numbered from zero without gaps.
        tables.Items(DataKeys.Articoli).Selected = True
        Dim view = DirectCast(Find(Of DataGridView)(form, "DataGridView1").DataSource, DataView)
        view(0)("Nome") = "Vite M6"
        view(0).EndEdit()
        ' A second provider saves A2 behind the screen's back. It reaches the view only if the
        ' screen refetches after its update.
        Save(DataKeys.Articoli, {"Codice", "A2", "Nome", "Dado"})
        Click(form, "btnUpdate")

        Assert.Equal("Vite M6", Saved(DataKeys.Articoli)(0)("Nome"))
        Assert.Equal({"A1", "A2"}, view.Cast(Of DataRowView)().Select(Function(r) r("Codice")))
    End Sub

    <Fact>
    Public Sub Esportare1WritesTheClientiToExportTxt()
        Save(DataKeys.Anagrafiche, {"RagioneSociale1", "Rossi", "RagioneSociale2", "& Figli", "Indirizzo", "Via Po 1", "Località", "Torino", "IsCliente", True},
             {"RagioneSociale1", "Bianchi", "IsFornitore", True})
        Dim form = Open(Of Esportare1)()
        AnswerNextDialog()
        Click(form, "btnExport")

        ' Bianchi, a supplier, is left out. The client's two RagioneSociale fields are joined with
        ' a space, and the 13 fields make 12 commas, with the empty ones still written.
        Assert.Equal({"Rossi & Figli,Via Po 1,Torino,,,,,,,,,,"}, File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "export.txt")))
    End Sub

    <Fact>
    Public Sub Esportare1And2QuoteAFieldWithACommaAQuoteOrALineBreak()
        Save(DataKeys.Anagrafiche, {"RagioneSociale1", "Rossi, ""Il Sole""", "Indirizzo", "Via Po 1, int. 2", "Note", "Ritira" & vbLf & "al mattino", "IsCliente", True})
        Dim form = Open(Of Esportare1)()
        AnswerNextDialog()
        Click(form, "btnExport")
        ' Single quotes keep the literal readable and are turned into double quotes below. A field
        ' holding a comma, a quote or a line break is wrapped in quotes, with its inner quotes
        ' doubled and its line break kept.
        Dim expected = "'Rossi, ''Il Sole''','Via Po 1, int. 2',,,,,,,,'Ritira" & vbLf & "al mattino',,,"
        Assert.Equal(expected.Replace("'", """") & Environment.NewLine, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "export.txt")))

        Dim esportare2 = Open(Of Esportare2)()
        Dim output = Path.Combine(folder, "export.txt")
        Find(Of TextBox)(esportare2, "edtOutputPath").Text = output
        AnswerNextDialog()
        Click(esportare2, "btnExport")
        Assert.Contains(",""Via Po 1, int. 2"",", File.ReadAllText(output))
    End Sub

    <Fact>
    Public Sub Esportare2WritesAnyTableWithOrWithoutTheIdFields()
        Save(DataKeys.Listini, {"Nome", "Base"})
        Save(DataKeys.ListiniArticoli, {"IdListino", 1, "IdArticolo", 3, "Prezzo", 2.5D})
        Dim form = Open(Of Esportare2)()
        Dim output = Path.Combine(folder, "export.txt")
        ' For each table, the default path is checked and then redirected into the test folder.
        ' The old file is deleted, since File.Delete does not throw on a missing one, so the
        ' non-empty first line must come from this export.
        For Each item As ListViewItem In Find(Of ListView)(form, "listTabelle").Items
            item.Selected = True
            Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, item.Text & ".txt"), Find(Of TextBox)(form, "edtOutputPath").Text)
            Find(Of TextBox)(form, "edtOutputPath").Text = output
            File.Delete(output)
            AnswerNextDialog()
            Click(form, "btnExport")
            Assert.True(File.ReadAllLines(output)(0).Length > 0, item.Text)
        Next
        Find(Of ListView)(form, "listTabelle").Items(DataKeys.ListiniArticoli).Selected = True
        Find(Of TextBox)(form, "edtOutputPath").Text = output
        AnswerNextDialog()
        Click(form, "btnExport")
        ' With chkIdFields ticked as the screen opens, the Id columns are left out, so only Prezzo
        ' and its value remain.
        Assert.Equal({"Prezzo", "2.5"}, File.ReadAllLines(output))

        Find(Of ComboBox)(form, "cboDelimiter").SelectedIndex = 1
        Find(Of CheckBox)(form, "chkIdFields").Checked = False
        AnswerNextDialog()
        Click(form, "btnExport")
        ' Item 1 of the delimiter combo gives semicolons, and unticking the box brings back Id and
        ' the two foreign keys. The decimal 2.5 is written with a point.
        Assert.Equal({"Id;IdListino;IdArticolo;Prezzo", "1;1;3;2.5"}, File.ReadAllLines(output))
    End Sub

    <Fact>
    Public Sub Importare1AddsNewCodesAndUpdatesKnownOnesFromTheFileBesideTheProgram()
        Save(DataKeys.Articoli, {"Codice", "ART002", "Nome", "Vecchio", "UMMovimenti", "PZ", "DataInserimento", New DateTime(2020, 1, 1)})
        Dim form = Open(Of Importare1)()
        Click(form, "Button1")

        ' The file beside the program holds one code that is already saved and four new ones.
        Assert.Equal("Aggiornamento database completato. 4 records aggiunti; 1 records aggiornati.", Find(Of Label)(form, "lblStato").Text)
        Dim articoli = Saved(DataKeys.Articoli)
        articoli.Sort = "Codice"
        Assert.Equal(5, articoli.Count)
        Assert.Equal("Bullone M8x40 PZ", articoli(1)("Nome") & " " & articoli(1)("UMMovimenti"))
        ' The known code takes its new Nome from the file but keeps its saved DataInserimento.
        Assert.Equal(New DateTime(2020, 1, 1), articoli(1)("DataInserimento"))
        Assert.Equal("N", articoli(0)("UMMovimenti"))
    End Sub

    <Fact>
    Public Sub Importare2ImportsArticlesAndPricesIntoANewListThenIntoTheChosenOne()
        Save(DataKeys.Articoli, {"Codice", "ART001", "Nome", "Vite", "DataInserimento", New DateTime(2020, 1, 1)})
        Dim form = Open(Of Importare2)()
        Find(Of ComboBox)(form, "cboListino").Text = "Estate"
        Click(form, "btnImport")

        Dim provider = MainForm.OpenData(folder)
        Dim listino = provider.GetData(DataKeys.Listini).Cast(Of DataRowView)().Single()
        Assert.Equal("Estate", listino("Nome"))
        Dim articoli = provider.GetData(DataKeys.Articoli)
        articoli.Sort = "Codice"
        Assert.Equal(New DateTime(2020, 1, 1), articoli(0)("DataInserimento"))
        Dim prezzi = listino.CreateChildView("FK_Listini_ListiniArticoli")
        prezzi.Sort = "IdArticolo"
        ' The prices are sorted by IdArticolo so that Find can locate the price of the fifth
        ' article, sorted by Codice.
        Assert.Equal(4.9D, prezzi(prezzi.Find(articoli(4)("Id")))("Prezzo"))
        Assert.Equal(5, prezzi.Count)

        provider.GetData(DataKeys.Listini)(0).CreateChildView("FK_Listini_ListiniArticoli")(0)("Prezzo") = 99D
        ' The edited price is written with the Listini update. The second import must then count
        ' all five prices as updated and restore the file's value.
        provider.UpdateCompany(DataKeys.Listini, True)
        Dim again = Open(Of Importare2)()
        Click(again, "btnImport")
        Assert.EndsWith("0 prezzi aggiunti, 5 prezzi aggiornati. 0 listini aggiunti, 1 listini aggiornati.", Find(Of Label)(again, "lblStato").Text)
        Assert.Equal(0.12D, Saved(DataKeys.ListiniArticoli)(0)("Prezzo"))

        Dim nuovo = Open(Of Importare2)()
        ' Typing a name that no list has leaves the combo without a selection.
        Find(Of ComboBox)(nuovo, "cboListino").SelectedIndex = -1
        Find(Of ComboBox)(nuovo, "cboListino").Text = "Listino Nuovo"
        Click(nuovo, "btnImport")
        Assert.Equal({"Estate", "Listino Nuovo"}, Saved(DataKeys.Listini).Cast(Of DataRowView)().Select(Function(r) r("Nome")))
    End Sub

    <Fact>
    Public Sub Importare2OpensWithoutADataProvider()
        MainForm.DataProvider = Nothing
        Dim form = Open(Of Importare2)()
        ' Even with no provider, the screen opens and fills in its default input path beside the
        ' program.
        Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "articoli e prezzi.txt"), Find(Of TextBox)(form, "edtInput").Text)
    End Sub

End Class
