''' <summary>
''' Dialog that lists every DataKeys table and writes the chosen one to a delimited text file,
''' one header line followed by one line per row.
''' </summary>
Public Class Esportare2

    Public Sub New()

        InitializeComponent()

        Me.listTabelle.Items.Clear()
        ' Each item shows the enum name, which also becomes the default file name, and keeps
        ' the enum value in Tag for the export.
        For Each index As Integer In [Enum].GetValues(GetType(Lanterex20.Data.Core.DataKeys))
            Dim item As ListViewItem = Me.listTabelle.Items.Add([Enum].GetName(GetType(Lanterex20.Data.Core.DataKeys), index))
            item.Tag = index
        Next
        ' Starts on the comma so the separator box is never empty by default.
        Me.cboDelimiter.SelectedIndex = 0

        If Me.listTabelle.Items.Count > 0 Then
            Me.listTabelle.Items(0).Selected = True
        End If

        Me.listTabelle.Focus()

    End Sub

    ''' <summary>
    ''' The path follows the selection, for example Articoli gives &lt;application
    ''' folder&gt;\Articoli.txt, and any path typed or picked before is replaced.
    ''' </summary>
    Private Sub listTabelle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listTabelle.SelectedIndexChanged

        If Me.listTabelle.SelectedItems.Count > 0 Then
            Me.edtOutputPath.Text = System.IO.Path.Combine(My.Application.Info.DirectoryPath, Me.listTabelle.SelectedItems(0).Text & ".txt")
        Else
            Me.edtOutputPath.Text = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "export.txt")
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Me.SaveFileDialog1.FileName = Me.edtOutputPath.Text
        Me.SaveFileDialog1.ShowDialog()
        Me.edtOutputPath.Text = Me.SaveFileDialog1.FileName

    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click

        ' MultiSelect is off, so this only stops an export with nothing selected.
        If Me.listTabelle.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        'La tabella da esportare:
        Dim dataKey As Lanterex20.Data.Core.DataKeys = CType(Me.listTabelle.SelectedItems(0).Tag, Lanterex20.Data.Core.DataKeys)
        ' The export takes the first character of the separator box (MaxLength 1 limits typed
        ' entries) and drops Id fields while the checkbox is checked, which is its default.
        Dim data As DataView = MainForm.DataProvider.GetData(dataKey)

        'Esportiamo:
        Dim record_count As Integer = ExportData(data, Me.edtOutputPath.Text, CChar(Me.cboDelimiter.Text), Me.chkIdFields.Checked)
        MessageBox.Show(String.Format("Esportati {0} records in {1}", record_count, Me.edtOutputPath.Text), "Export completato", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Values are written with ToString, in double quotes with any quote doubled when they hold the
    ''' separator, a quote or a line break. Errors come back as ApplicationException with the cause
    ''' as inner exception.
    ''' </summary>
    Private Function ExportData(ByRef dataSource As DataView, outputPath As String, splitter As Char, ignoreIdFields As Boolean) As Integer

        'Apriamo il file di output:
        Dim writer As System.IO.StreamWriter

        Try
            ' False overwrites an existing file. Opening stays outside the main Try, so
            ' Finally only runs on an opened writer.
            writer = New System.IO.StreamWriter(outputPath, False)
        Catch ex As Exception
            Throw New ApplicationException("Si è verificato un problema durante l'apertura del file di output: " & ex.Message, ex)
        End Try

        Try

            'Scriviamo l'intestazione (i nomi dei campi)
            Dim recordCounter As Integer = 0
            Dim FieldsList As New Collection 'Raccogliamo i nomi dei campi in una collection, questo velocizza l'export
            Dim FieldsGroup As New Text.StringBuilder
            Dim column As DataColumn
            ' A name starting with "Id" is dropped only when ignoreIdFields is True, and
            ' "TimeStamp" is always dropped.
            For Each column In dataSource.Table.Columns

                'Due condizioni determinano il skipping o meno di un campo dall'export:
                If (Not column.ColumnName.StartsWith("Id") OrElse column.ColumnName.StartsWith("Id") AndAlso Not ignoreIdFields) AndAlso
                   Not (column.ColumnName = "TimeStamp") Then
                    FieldsList.Add(column.ColumnName)
                    FieldsGroup.Append(column.ColumnName & splitter)
                End If

            Next
            writer.WriteLine(FieldsGroup.ToString.TrimEnd(splitter))

            'Scriviamo le linee di dati
            Dim recordView As DataRowView
            Dim fieldName As String
            ' Enumerating the DataView follows its filter and sort, not the raw table.
            For Each recordView In dataSource

                'Concateniamo la linea dei dati:
                FieldsGroup = New Text.StringBuilder
                For Each fieldName In FieldsList
                    FieldsGroup.Append(Campo(recordView(fieldName).ToString, splitter) & splitter)
                Next
                ' Only the last separator goes, so with "," the values A, empty, empty give "A,,",
                ' as many fields as the header.
                writer.WriteLine(FieldsGroup.ToString(0, FieldsGroup.Length - 1))

                recordCounter += 1
            Next

            Return recordCounter

        Catch ex As Exception

            'Gestiamo l'errore in maniera outer
            Throw New ApplicationException("Si è verificato un problema durante l'esportazione dei dati: " & ex.Message, ex)

        Finally
            ' Also runs after a failure, leaving a partial file behind.
            writer.Close()
            writer.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' The value as one field: in double quotes, with any quote doubled, when it holds the
    ''' separator, a quote or a line break; as it is otherwise.
    ''' </summary>
    Friend Shared Function Campo(value As String, splitter As Char) As String
        If value.IndexOfAny(New Char() {splitter, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return value
        Return """" & value.Replace("""", """""") & """"
    End Function

#Region "Overloads"

    ''' <summary>
    ''' Missing arguments fall back to DefaultOutputPath and a comma, and Id fields are kept.
    ''' </summary>
    Private Function ExportData(dataSource As DataView) As Integer
        Return ExportData(dataSource, DefaultOutputPath, DefaultSplitter, False)
    End Function

    Private Function ExportData(dataSource As DataView, outputPath As String) As Integer
        Return ExportData(dataSource, outputPath, DefaultSplitter, False)
    End Function

    Private Function ExportData(dataSource As DataView, splitter As Char) As Integer
        Return ExportData(dataSource, DefaultOutputPath, splitter, False)
    End Function

    Private Function ExportData(dataSource As DataView, ignoreIdFields As Boolean) As Integer
        Return ExportData(dataSource, DefaultOutputPath, DefaultSplitter, ignoreIdFields)
    End Function

    Private Function ExportData(dataSource As DataView, outputPath As String, splitter As Char) As Integer
        Return ExportData(dataSource, outputPath, splitter, False)
    End Function

    Private Function ExportData(dataSource As DataView, outputPath As String, ignoreIdFields As Boolean) As Integer
        Return ExportData(dataSource, outputPath, DefaultSplitter, ignoreIdFields)
    End Function

    Private Function ExportData(datasource As DataView, splitter As Char, ignoreIdFields As Boolean) As Integer
        Return ExportData(datasource, DefaultOutputPath, splitter, ignoreIdFields)
    End Function

#End Region

#Region "Defaults"

    Private Function DefaultOutputPath() As String
        Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "export.txt")
    End Function

    Private Function DefaultSplitter() As Char
        Return ","c
    End Function

#End Region

End Class
