' Imports articles and their prices from a comma-separated text file into the shared article table
' and into one price list, then saves both to the company database. The constructor takes the
' article and price-list views from MainForm.DataProvider and binds the list combo to the lists.
' The import button resolves or creates the list, then walks the file line by line, doing a
' find-or-add on the article by code and another on that article's price row within the list. Each
' view gets the sort its Find needs before the lookups, and articles are saved before price lists.
Imports System.IO
Imports System.Data
Imports Lanterex20
Imports Lanterex20.Enums.Listini

Public Class Importare2


    Private m_articoli As DataView
    Private m_importFile As String = "articoli.txt"


    Public Sub New()
        InitializeComponent()

        Dim provider = MainForm.DataProvider
        If (provider IsNot Nothing) Then
            m_articoli = provider.GetData(Lanterex20.Data.Core.DataKeys.Articoli)
        End If

        edtInput.Text = Path.Combine(My.Application.Info.DirectoryPath, "articoli e prezzi.txt")
        ' ValueMember "Id" makes SelectedValue the chosen list's Id, which the import uses to
        ' decide between reusing a list and creating one.
        cboListino.DataSource = provider?.GetData(Lanterex20.Data.Core.DataKeys.Listini)
        cboListino.DisplayMember = "Nome"
        cboListino.ValueMember = "Id"
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim listini = DirectCast(cboListino.DataSource, DataView)
        ' The combo's value and text are read first: the Sort below can reset the combo bound to
        ' this view.
        Dim idListino = cboListino.SelectedValue
        Dim nome = cboListino.Text

        listini.Sort = "Id"

        Dim numNuoviListini = 0
        Dim numListiniAggiornati = 0

        Dim listino As DataRowView
        ' With no list selected, a new list row is added, named after whatever text is typed in
        ' the combo.
        If (idListino Is Nothing) Then
            listino = listini.AddNew()
            listino.BeginEdit()
            listino("Nome") = nome
            ' Defaults are filled only while IdValuta is still empty, so they apply to the freshly
            ' added row.
            If (listino("IdValuta") Is DBNull.Value) Then
                listino("DataCreazione") = Now.ToShortDateString()
                listino("TipoListino") = Tipo.Vendita
                listino("CalcoloPrezzo") = CalcoloPrezzi.NormaleConRivalutazioneIVA
                listino("IdValuta") = 1
            End If
            listino.EndEdit()
            numNuoviListini += 1
        Else
            ' Find relies on the "Id" sort set above and returns the position of the selected
            ' list.
            listino = listini(listini.Find(idListino))
            numListiniAggiornati += 1
        End If


        lblStato.Text = "Import in corso..."
        lblStato.Refresh()

        Dim f As StreamReader
        Try
            f = New StreamReader(edtInput.Text)
        Catch ex As Exception
            Throw New FileNotFoundException("Non è stato possibile aprire il file di input", ex)
        End Try

        ' Find by code below needs the view sorted on Codice.
        m_articoli.Sort = "Codice"
        Dim delimiter As Char = ","

        Dim numNuoviArticoli As Integer = 0
        Dim numArticoliAggiornati As Integer = 0
        Dim numNuoviPrezzi As Integer = 0
        Dim numPrezziAggiornati As Integer = 0

        Try
            While (f.Peek <> -1)
                ' Each line is Codice,Nome,Prezzo: "A01,Vite,1.5" gives code A01, name Vite and
                ' price 1.5. A line with fewer than three fields or a non-numeric price throws,
                ' and the catch below wraps it, so the import stops with earlier lines already
                ' changed in memory.
                Dim row As String() = f.ReadLine().Split(delimiter)

                Dim codice = row(0)
                Dim index = m_articoli.Find(codice)
                Dim art As DataRowView
                If (index = -1) Then
                    numNuoviArticoli += 1
                    art = m_articoli.AddNew()

                Else
                    art = m_articoli(index)
                    numArticoliAggiornati += 1
                End If

                art.BeginEdit()
                art("Codice") = row(0)
                art("Nome") = row(1)
                Dim prezzo As Double = row(2)
                ' An empty DataInserimento marks a new article, so existing articles keep their
                ' units and insertion date.
                If (art("DataInserimento") Is DBNull.Value) Then
                    art("DataInserimento") = Now.ToShortDateString()
                    art("UMMovimenti") = "N"
                    art("UMInventario") = art("UMMovimenti")
                End If
                ' This Id links the article to its price row below.
                Dim idArticolo As Integer = art("Id")
                art.EndEdit()

                Dim listiniArticoli As DataView
                ' A Dim without an initializer inside a VB loop keeps its value between
                ' iterations, so the child view is built and sorted only once, on the first line.
                If (listiniArticoli Is Nothing) Then
                    ' The child view holds only the price rows of the chosen list, so the Find by
                    ' IdArticolo looks within that list alone.
                    listiniArticoli = listino.CreateChildView("FK_Listini_ListiniArticoli")
                    listiniArticoli.Sort = "IdArticolo"
                End If

                Dim listArt As DataRowView
                Dim index2 = listiniArticoli.Find(idArticolo)
                If (index2 = -1) Then
                    listArt = listiniArticoli.AddNew()
                    numNuoviPrezzi += 1
                Else
                    listArt = listiniArticoli(index2)
                    numPrezziAggiornati += 1
                End If
                listArt.BeginEdit()
                ' Only a new price row gets its article Id; an existing one keeps it and just has
                ' Prezzo overwritten.
                If (listArt("IdArticolo") Is DBNull.Value) Then
                    listArt("IdArticolo") = idArticolo
                End If
                listArt("Prezzo") = prezzo
                listArt.EndEdit()
            End While

            f.Close()
            f.Dispose()
            lblStato.Text = String.Format("Import completato.", numNuoviArticoli, numArticoliAggiornati)
            lblStato.Refresh()
        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'import degli articoli: " & ex.Message, ex)
        Finally
            ' Also when a line fails, so the input file is not left open.
            f.Close()
        End Try

        Try
            ' Reached only after every line was read without error.
            MainForm.DataProvider.UpdateCompany(Lanterex20.Data.Core.DataKeys.Articoli, False)
            MainForm.DataProvider.UpdateCompany(Lanterex20.Data.Core.DataKeys.Listini, True)
            lblStato.Text = String.Format("Aggiornamento database completato. {0} articoli aggiunti; {1} articoli aggiornati. {2} prezzi aggiunti, {3} prezzi aggiornati. {4} listini aggiunti, {5} listini aggiornati.",
                                       numNuoviArticoli, numArticoliAggiornati, numNuoviPrezzi, numPrezziAggiornati, numNuoviListini, numListiniAggiornati)
            lblStato.Refresh()
        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'aggiornamento del database aziendale: " & ex.Message, ex)
        End Try

    End Sub

End Class
