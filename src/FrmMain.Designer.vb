<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Mn_SelEmpresa = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_NovaEmpresa = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Bancos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Sair = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_SelEmpresa, Me.Mn_NovaEmpresa, Me.Mn_Bancos, Me.Mn_Sair})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(640, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'Mn_SelEmpresa
        '
        Me.Mn_SelEmpresa.Name = "Mn_SelEmpresa"
        Me.Mn_SelEmpresa.Text = "Selecionar &Empresa"
        '
        'Mn_NovaEmpresa
        '
        Me.Mn_NovaEmpresa.Name = "Mn_NovaEmpresa"
        Me.Mn_NovaEmpresa.Text = "&Nova Empresa"
        '
        'Mn_Bancos
        '
        Me.Mn_Bancos.Enabled = False
        Me.Mn_Bancos.Name = "Mn_Bancos"
        Me.Mn_Bancos.Text = "Importação &Bancos"
        '
        'Mn_Sair
        '
        Me.Mn_Sair.Name = "Mn_Sair"
        Me.Mn_Sair.Text = "&Sair"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 400)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents Mn_SelEmpresa As ToolStripMenuItem
    Friend WithEvents Mn_NovaEmpresa As ToolStripMenuItem
    Friend WithEvents Mn_Bancos As ToolStripMenuItem
    Friend WithEvents Mn_Sair As ToolStripMenuItem
End Class
