<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Modificare
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Modificare))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.listArticoli = New System.Windows.Forms.ListBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.editCodice = New System.Windows.Forms.TextBox()
        Me.editNome = New System.Windows.Forms.TextBox()
        Me.gbArticoli = New System.Windows.Forms.GroupBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.gbEdit = New System.Windows.Forms.GroupBox()
        Me.gbArticoli.SuspendLayout()
        Me.gbEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(495, 47)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(284, 48)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(98, 23)
        Me.btnLoad.TabIndex = 0
        Me.btnLoad.Text = "&Riempi lista"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'listArticoli
        '
        Me.listArticoli.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listArticoli.FormattingEnabled = True
        Me.listArticoli.Location = New System.Drawing.Point(6, 19)
        Me.listArticoli.Name = "listArticoli"
        Me.listArticoli.ScrollAlwaysVisible = True
        Me.listArticoli.Size = New System.Drawing.Size(475, 186)
        Me.listArticoli.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(388, 48)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(109, 23)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "&Aggiorna Database"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(409, 45)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "&Applica"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'editCodice
        '
        Me.editCodice.Location = New System.Drawing.Point(6, 19)
        Me.editCodice.Name = "editCodice"
        Me.editCodice.Size = New System.Drawing.Size(118, 20)
        Me.editCodice.TabIndex = 0
        '
        'editNome
        '
        Me.editNome.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.editNome.Location = New System.Drawing.Point(127, 19)
        Me.editNome.Name = "editNome"
        Me.editNome.Size = New System.Drawing.Size(354, 20)
        Me.editNome.TabIndex = 1
        '
        'gbArticoli
        '
        Me.gbArticoli.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbArticoli.Controls.Add(Me.btnDelete)
        Me.gbArticoli.Controls.Add(Me.btnEdit)
        Me.gbArticoli.Controls.Add(Me.listArticoli)
        Me.gbArticoli.Enabled = False
        Me.gbArticoli.Location = New System.Drawing.Point(12, 77)
        Me.gbArticoli.Name = "gbArticoli"
        Me.gbArticoli.Size = New System.Drawing.Size(487, 250)
        Me.gbArticoli.TabIndex = 2
        Me.gbArticoli.TabStop = False
        Me.gbArticoli.Text = "Articoli"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(87, 219)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Elimina"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(6, 219)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "&Modifica"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'gbEdit
        '
        Me.gbEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbEdit.Controls.Add(Me.editCodice)
        Me.gbEdit.Controls.Add(Me.editNome)
        Me.gbEdit.Controls.Add(Me.btnOk)
        Me.gbEdit.Enabled = False
        Me.gbEdit.Location = New System.Drawing.Point(12, 333)
        Me.gbEdit.Name = "gbEdit"
        Me.gbEdit.Size = New System.Drawing.Size(487, 75)
        Me.gbEdit.TabIndex = 3
        Me.gbEdit.TabStop = False
        Me.gbEdit.Text = "Edit"
        '
        'Modificare
        '
        Me.AcceptButton = Me.btnLoad
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 415)
        Me.Controls.Add(Me.gbEdit)
        Me.Controls.Add(Me.gbArticoli)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Modificare"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DataProvider: modificare dati"
        Me.gbArticoli.ResumeLayout(False)
        Me.gbEdit.ResumeLayout(False)
        Me.gbEdit.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents btnLoad As Button
    Friend WithEvents listArticoli As ListBox
    Friend WithEvents btnUpdate As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents editCodice As TextBox
    Friend WithEvents editNome As TextBox
    Friend WithEvents gbArticoli As GroupBox
    Friend WithEvents gbEdit As GroupBox
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnEdit As Button
End Class
