<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDati = New System.Windows.Forms.Label()
        Me.btnConsultare = New System.Windows.Forms.Button()
        Me.btnAggiungere = New System.Windows.Forms.Button()
        Me.btnModificare = New System.Windows.Forms.Button()
        Me.btnDataBinding1 = New System.Windows.Forms.Button()
        Me.btnDataBinding2 = New System.Windows.Forms.Button()
        Me.btnEsportare1 = New System.Windows.Forms.Button()
        Me.btnEsportare2 = New System.Windows.Forms.Button()
        Me.btnImportare1 = New System.Windows.Forms.Button()
        Me.btnImportare2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDati
        '
        Me.lblDati.Location = New System.Drawing.Point(12, 9)
        Me.lblDati.Name = "lblDati"
        Me.lblDati.Size = New System.Drawing.Size(390, 34)
        Me.lblDati.TabIndex = 0
        '
        'btnConsultare
        '
        Me.btnConsultare.Location = New System.Drawing.Point(12, 46)
        Me.btnConsultare.Name = "btnConsultare"
        Me.btnConsultare.Size = New System.Drawing.Size(126, 30)
        Me.btnConsultare.TabIndex = 1
        Me.btnConsultare.Text = "Consultare"
        Me.btnConsultare.UseVisualStyleBackColor = True
        '
        'btnAggiungere
        '
        Me.btnAggiungere.Location = New System.Drawing.Point(144, 46)
        Me.btnAggiungere.Name = "btnAggiungere"
        Me.btnAggiungere.Size = New System.Drawing.Size(126, 30)
        Me.btnAggiungere.TabIndex = 2
        Me.btnAggiungere.Text = "Aggiungere"
        Me.btnAggiungere.UseVisualStyleBackColor = True
        '
        'btnModificare
        '
        Me.btnModificare.Location = New System.Drawing.Point(276, 46)
        Me.btnModificare.Name = "btnModificare"
        Me.btnModificare.Size = New System.Drawing.Size(126, 30)
        Me.btnModificare.TabIndex = 3
        Me.btnModificare.Text = "Modificare"
        Me.btnModificare.UseVisualStyleBackColor = True
        '
        'btnDataBinding1
        '
        Me.btnDataBinding1.Location = New System.Drawing.Point(12, 82)
        Me.btnDataBinding1.Name = "btnDataBinding1"
        Me.btnDataBinding1.Size = New System.Drawing.Size(126, 30)
        Me.btnDataBinding1.TabIndex = 4
        Me.btnDataBinding1.Text = "DataBinding1"
        Me.btnDataBinding1.UseVisualStyleBackColor = True
        '
        'btnDataBinding2
        '
        Me.btnDataBinding2.Location = New System.Drawing.Point(144, 82)
        Me.btnDataBinding2.Name = "btnDataBinding2"
        Me.btnDataBinding2.Size = New System.Drawing.Size(126, 30)
        Me.btnDataBinding2.TabIndex = 5
        Me.btnDataBinding2.Text = "DataBinding2"
        Me.btnDataBinding2.UseVisualStyleBackColor = True
        '
        'btnEsportare1
        '
        Me.btnEsportare1.Location = New System.Drawing.Point(276, 82)
        Me.btnEsportare1.Name = "btnEsportare1"
        Me.btnEsportare1.Size = New System.Drawing.Size(126, 30)
        Me.btnEsportare1.TabIndex = 6
        Me.btnEsportare1.Text = "Esportare1"
        Me.btnEsportare1.UseVisualStyleBackColor = True
        '
        'btnEsportare2
        '
        Me.btnEsportare2.Location = New System.Drawing.Point(12, 118)
        Me.btnEsportare2.Name = "btnEsportare2"
        Me.btnEsportare2.Size = New System.Drawing.Size(126, 30)
        Me.btnEsportare2.TabIndex = 7
        Me.btnEsportare2.Text = "Esportare2"
        Me.btnEsportare2.UseVisualStyleBackColor = True
        '
        'btnImportare1
        '
        Me.btnImportare1.Location = New System.Drawing.Point(144, 118)
        Me.btnImportare1.Name = "btnImportare1"
        Me.btnImportare1.Size = New System.Drawing.Size(126, 30)
        Me.btnImportare1.TabIndex = 8
        Me.btnImportare1.Text = "Importare1"
        Me.btnImportare1.UseVisualStyleBackColor = True
        '
        'btnImportare2
        '
        Me.btnImportare2.Location = New System.Drawing.Point(276, 118)
        Me.btnImportare2.Name = "btnImportare2"
        Me.btnImportare2.Size = New System.Drawing.Size(126, 30)
        Me.btnImportare2.TabIndex = 9
        Me.btnImportare2.Text = "Importare2"
        Me.btnImportare2.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 168)
        Me.Controls.Add(Me.btnConsultare)
        Me.Controls.Add(Me.btnAggiungere)
        Me.Controls.Add(Me.btnModificare)
        Me.Controls.Add(Me.btnDataBinding1)
        Me.Controls.Add(Me.btnDataBinding2)
        Me.Controls.Add(Me.btnEsportare1)
        Me.Controls.Add(Me.btnEsportare2)
        Me.Controls.Add(Me.btnImportare1)
        Me.Controls.Add(Me.btnImportare2)
        Me.Controls.Add(Me.lblDati)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lanterex: esempi DataProvider"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDati As System.Windows.Forms.Label
    Friend WithEvents btnConsultare As System.Windows.Forms.Button
    Friend WithEvents btnAggiungere As System.Windows.Forms.Button
    Friend WithEvents btnModificare As System.Windows.Forms.Button
    Friend WithEvents btnDataBinding1 As System.Windows.Forms.Button
    Friend WithEvents btnDataBinding2 As System.Windows.Forms.Button
    Friend WithEvents btnEsportare1 As System.Windows.Forms.Button
    Friend WithEvents btnEsportare2 As System.Windows.Forms.Button
    Friend WithEvents btnImportare1 As System.Windows.Forms.Button
    Friend WithEvents btnImportare2 As System.Windows.Forms.Button
End Class
