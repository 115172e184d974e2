<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuStampe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEtichetta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRegistro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRicettario = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScheda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEsci = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStampe, Me.mnuEsci})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'mnuStampe
        '
        Me.mnuStampe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEtichetta, Me.mnuRegistro, Me.mnuRicettario, Me.mnuScheda})
        Me.mnuStampe.Name = "mnuStampe"
        Me.mnuStampe.Text = "Stampe"
        '
        'mnuEtichetta
        '
        Me.mnuEtichetta.Name = "mnuEtichetta"
        Me.mnuEtichetta.Text = "Etichetta nutrizionale..."
        '
        'mnuRegistro
        '
        Me.mnuRegistro.Name = "mnuRegistro"
        Me.mnuRegistro.Text = "Registro allergeni"
        '
        'mnuRicettario
        '
        Me.mnuRicettario.Name = "mnuRicettario"
        Me.mnuRicettario.Text = "Ricettario di laboratorio"
        '
        'mnuScheda
        '
        Me.mnuScheda.Name = "mnuScheda"
        Me.mnuScheda.Text = "Scheda di laboratorio..."
        '
        'mnuEsci
        '
        Me.mnuEsci.Name = "mnuEsci"
        Me.mnuEsci.Text = "Esci"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NUTRI"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuStampe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEtichetta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegistro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRicettario As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScheda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEsci As System.Windows.Forms.ToolStripMenuItem

End Class
