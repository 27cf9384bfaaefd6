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
        Me.panelScreens = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'lblDati
        '
        Me.lblDati.Location = New System.Drawing.Point(12, 9)
        Me.lblDati.Name = "lblDati"
        Me.lblDati.Size = New System.Drawing.Size(390, 34)
        Me.lblDati.TabIndex = 0
        '
        'panelScreens
        '
        Me.panelScreens.Location = New System.Drawing.Point(12, 46)
        Me.panelScreens.Name = "panelScreens"
        Me.panelScreens.Size = New System.Drawing.Size(390, 110)
        Me.panelScreens.TabIndex = 1
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 168)
        Me.Controls.Add(Me.panelScreens)
        Me.Controls.Add(Me.lblDati)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lanterex: esempi DataProvider"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDati As System.Windows.Forms.Label
    Friend WithEvents panelScreens As System.Windows.Forms.FlowLayoutPanel
End Class
