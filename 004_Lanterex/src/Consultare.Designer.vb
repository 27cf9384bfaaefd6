<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Consultare
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.RagioneSociale = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Indirizzo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Località = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Provincia = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.chkClienti = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkVettori = New System.Windows.Forms.CheckBox()
        Me.chkAgenti = New System.Windows.Forms.CheckBox()
        Me.chkFornitori = New System.Windows.Forms.CheckBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.RagioneSociale, Me.Indirizzo, Me.Località, Me.Provincia})
        Me.ListView1.Location = New System.Drawing.Point(12, 122)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(399, 204)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'RagioneSociale
        '
        Me.RagioneSociale.Text = "Ragione sociale"
        '
        'Indirizzo
        '
        Me.Indirizzo.Text = "Indirizzo"
        '
        'Località
        '
        Me.Località.Text = "Località"
        '
        'Provincia
        '
        Me.Provincia.Text = "Provincia"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(402, 29)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "In questo esempio si prendono le Anagrafiche, si applica eventualmente un filtro, " & _
    "quindi si scorrono i records risultanti riempendo una ListView con i valori di al" & _
    "cuni campi."
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(184, 42)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "&Applica"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chkClienti
        '
        Me.chkClienti.AutoSize = True
        Me.chkClienti.Checked = True
        Me.chkClienti.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClienti.Location = New System.Drawing.Point(12, 19)
        Me.chkClienti.Name = "chkClienti"
        Me.chkClienti.Size = New System.Drawing.Size(54, 17)
        Me.chkClienti.TabIndex = 0
        Me.chkClienti.Text = "Clienti"
        Me.chkClienti.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.chkVettori)
        Me.GroupBox1.Controls.Add(Me.chkAgenti)
        Me.GroupBox1.Controls.Add(Me.chkFornitori)
        Me.GroupBox1.Controls.Add(Me.chkClienti)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(268, 72)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Condizioni"
        '
        'chkVettori
        '
        Me.chkVettori.AutoSize = True
        Me.chkVettori.Checked = True
        Me.chkVettori.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVettori.Location = New System.Drawing.Point(203, 19)
        Me.chkVettori.Name = "chkVettori"
        Me.chkVettori.Size = New System.Drawing.Size(56, 17)
        Me.chkVettori.TabIndex = 3
        Me.chkVettori.Text = "Vettori"
        Me.chkVettori.UseVisualStyleBackColor = True
        '
        'chkAgenti
        '
        Me.chkAgenti.AutoSize = True
        Me.chkAgenti.Checked = True
        Me.chkAgenti.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAgenti.Location = New System.Drawing.Point(141, 19)
        Me.chkAgenti.Name = "chkAgenti"
        Me.chkAgenti.Size = New System.Drawing.Size(56, 17)
        Me.chkAgenti.TabIndex = 2
        Me.chkAgenti.Text = "Agenti"
        Me.chkAgenti.UseVisualStyleBackColor = True
        '
        'chkFornitori
        '
        Me.chkFornitori.AutoSize = True
        Me.chkFornitori.Checked = True
        Me.chkFornitori.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFornitori.Location = New System.Drawing.Point(72, 19)
        Me.chkFornitori.Name = "chkFornitori"
        Me.chkFornitori.Size = New System.Drawing.Size(63, 17)
        Me.chkFornitori.TabIndex = 1
        Me.chkFornitori.Text = "Fornitori"
        Me.chkFornitori.UseVisualStyleBackColor = True
        '
        'lblCount
        '
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(9, 333)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(0, 13)
        Me.lblCount.TabIndex = 2
        '
        'Consultare
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 355)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Consultare"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Consultare"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents RagioneSociale As System.Windows.Forms.ColumnHeader
    Friend WithEvents Indirizzo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Località As System.Windows.Forms.ColumnHeader
    Friend WithEvents Provincia As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkClienti As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkVettori As System.Windows.Forms.CheckBox
    Friend WithEvents chkAgenti As System.Windows.Forms.CheckBox
    Friend WithEvents chkFornitori As System.Windows.Forms.CheckBox
    Friend WithEvents lblCount As System.Windows.Forms.Label
End Class
