<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Esportare1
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.lblStato = New System.Windows.Forms.Label()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(311, 48)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "In questo esempio si esportano i Clienti in un file di testo in formato CSV (Comm" & _
    "a Separated Values, campi separati da virgola)."
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(217, 51)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(91, 23)
        Me.btnExport.TabIndex = 1
        Me.btnExport.Text = "Esporta"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'lblStato
        '
        Me.lblStato.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStato.Location = New System.Drawing.Point(5, 77)
        Me.lblStato.Name = "lblStato"
        Me.lblStato.Size = New System.Drawing.Size(303, 46)
        Me.lblStato.TabIndex = 5
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(217, 126)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(91, 23)
        Me.btnOpen.TabIndex = 6
        Me.btnOpen.Text = "Apri file"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'Esportare1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 162)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.lblStato)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Esportare1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DataProvider: Esportare"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents lblStato As System.Windows.Forms.Label
    Friend WithEvents btnOpen As System.Windows.Forms.Button
End Class
