<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSelEmpresa
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSelEmpresa))
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.lb_Texto = New System.Windows.Forms.Label()
        Me.Bt_Sair = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 50)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.HideInactiveSolid
        Me.Grid.Size = New System.Drawing.Size(520, 356)
        Me.Grid.TabIndex = 168
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'lb_Texto
        '
        Me.lb_Texto.Location = New System.Drawing.Point(5, 9)
        Me.lb_Texto.Name = "lb_Texto"
        Me.lb_Texto.Size = New System.Drawing.Size(520, 27)
        Me.lb_Texto.TabIndex = 173
        Me.lb_Texto.Text = "Texto Cópia"
        Me.lb_Texto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_Sair
        '
        Me.Bt_Sair.CausesValidation = False
        Me.Bt_Sair.Location = New System.Drawing.Point(450, 415)
        Me.Bt_Sair.Name = "Bt_Sair"
        Me.Bt_Sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Sair.TabIndex = 174
        Me.Bt_Sair.Text = "&Sair"
        Me.Bt_Sair.UseVisualStyleBackColor = True
        '
        'FrmSelEmpresa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 444)
        Me.Controls.Add(Me.Bt_Sair)
        Me.Controls.Add(Me.lb_Texto)
        Me.Controls.Add(Me.Grid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelEmpresa"
        Me.Text = "Selecionar Empresa"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents lb_Texto As Label
    Friend WithEvents Bt_Sair As Button
End Class
