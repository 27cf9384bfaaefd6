<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Importare2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Importare2))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.edtInput = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboListino = New System.Windows.Forms.ComboBox()
        Me.lblStato = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(417, 65)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(338, 138)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(91, 23)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Importa"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'edtInput
        '
        Me.edtInput.Location = New System.Drawing.Point(126, 77)
        Me.edtInput.Name = "edtInput"
        Me.edtInput.Size = New System.Drawing.Size(303, 20)
        Me.edtInput.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "File da importare:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 106)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Listino da aggiornare:"
        '
        'cboListino
        '
        Me.cboListino.FormattingEnabled = True
        Me.cboListino.Location = New System.Drawing.Point(126, 103)
        Me.cboListino.Name = "cboListino"
        Me.cboListino.Size = New System.Drawing.Size(182, 21)
        Me.cboListino.TabIndex = 1
        '
        'lblStato
        '
        Me.lblStato.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStato.Location = New System.Drawing.Point(12, 164)
        Me.lblStato.Name = "lblStato"
        Me.lblStato.Size = New System.Drawing.Size(417, 46)
        Me.lblStato.TabIndex = 10
        '
        'Importare2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(441, 217)
        Me.Controls.Add(Me.lblStato)
        Me.Controls.Add(Me.cboListino)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.edtInput)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnImport)
        Me.Name = "Importare2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DataProvider: importare articoli e prezzi"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents btnImport As Button
    Friend WithEvents edtInput As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cboListino As ComboBox
    Friend WithEvents lblStato As Label
End Class
