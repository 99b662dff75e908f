<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBancos
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBancos))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Lb_Conta = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Bt_Conta = New System.Windows.Forms.Button()
        Me.Tb_Conta = New System.Windows.Forms.TextBox()
        Me.Lb_Diario = New System.Windows.Forms.Label()
        Me.Lb_Doc = New System.Windows.Forms.Label()
        Me.Bt_Doc = New System.Windows.Forms.Button()
        Me.Bt_Diario = New System.Windows.Forms.Button()
        Me.Tb_Doc = New System.Windows.Forms.TextBox()
        Me.Tb_Diario = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Tb_Folder = New System.Windows.Forms.TextBox()
        Me.lb_Pasta = New System.Windows.Forms.Label()
        Me.Bt_Folder = New System.Windows.Forms.Button()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.btCancGerar = New System.Windows.Forms.Button()
        Me.BtGerar = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Lb_Conta)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Bt_Conta)
        Me.GroupBox1.Controls.Add(Me.Tb_Conta)
        Me.GroupBox1.Controls.Add(Me.Lb_Diario)
        Me.GroupBox1.Controls.Add(Me.Lb_Doc)
        Me.GroupBox1.Controls.Add(Me.Bt_Doc)
        Me.GroupBox1.Controls.Add(Me.Bt_Diario)
        Me.GroupBox1.Controls.Add(Me.Tb_Doc)
        Me.GroupBox1.Controls.Add(Me.Tb_Diario)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Tb_Folder)
        Me.GroupBox1.Controls.Add(Me.lb_Pasta)
        Me.GroupBox1.Controls.Add(Me.Bt_Folder)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(907, 133)
        Me.GroupBox1.TabIndex = 803
        Me.GroupBox1.TabStop = False
        '
        'Lb_Conta
        '
        Me.Lb_Conta.Location = New System.Drawing.Point(261, 67)
        Me.Lb_Conta.Name = "Lb_Conta"
        Me.Lb_Conta.Size = New System.Drawing.Size(207, 20)
        Me.Lb_Conta.TabIndex = 861
        Me.Lb_Conta.Text = "TpDoc"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 20)
        Me.Label3.TabIndex = 860
        Me.Label3.Text = "Conta Banco"
        '
        'Bt_Conta
        '
        Me.Bt_Conta.CausesValidation = False
        Me.Bt_Conta.Location = New System.Drawing.Point(231, 66)
        Me.Bt_Conta.Name = "Bt_Conta"
        Me.Bt_Conta.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Conta.TabIndex = 862
        Me.Bt_Conta.TabStop = False
        Me.Bt_Conta.Text = "..."
        Me.Bt_Conta.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Conta.UseVisualStyleBackColor = True
        '
        'Tb_Conta
        '
        Me.Tb_Conta.Location = New System.Drawing.Point(100, 67)
        Me.Tb_Conta.MaxLength = 19
        Me.Tb_Conta.Name = "Tb_Conta"
        Me.Tb_Conta.Size = New System.Drawing.Size(131, 20)
        Me.Tb_Conta.TabIndex = 854
        '
        'Lb_Diario
        '
        Me.Lb_Diario.Location = New System.Drawing.Point(183, 16)
        Me.Lb_Diario.Name = "Lb_Diario"
        Me.Lb_Diario.Size = New System.Drawing.Size(207, 20)
        Me.Lb_Diario.TabIndex = 857
        Me.Lb_Diario.Text = "TpDoc"
        '
        'Lb_Doc
        '
        Me.Lb_Doc.Location = New System.Drawing.Point(183, 41)
        Me.Lb_Doc.Name = "Lb_Doc"
        Me.Lb_Doc.Size = New System.Drawing.Size(207, 20)
        Me.Lb_Doc.TabIndex = 856
        Me.Lb_Doc.Text = "TpDoc"
        '
        'Bt_Doc
        '
        Me.Bt_Doc.CausesValidation = False
        Me.Bt_Doc.Location = New System.Drawing.Point(156, 40)
        Me.Bt_Doc.Name = "Bt_Doc"
        Me.Bt_Doc.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Doc.TabIndex = 861
        Me.Bt_Doc.TabStop = False
        Me.Bt_Doc.Text = "..."
        Me.Bt_Doc.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Doc.UseVisualStyleBackColor = True
        '
        'Bt_Diario
        '
        Me.Bt_Diario.CausesValidation = False
        Me.Bt_Diario.Location = New System.Drawing.Point(156, 12)
        Me.Bt_Diario.Name = "Bt_Diario"
        Me.Bt_Diario.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Diario.TabIndex = 860
        Me.Bt_Diario.TabStop = False
        Me.Bt_Diario.Text = "..."
        Me.Bt_Diario.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Diario.UseVisualStyleBackColor = True
        '
        'Tb_Doc
        '
        Me.Tb_Doc.Location = New System.Drawing.Point(100, 41)
        Me.Tb_Doc.MaxLength = 4
        Me.Tb_Doc.Name = "Tb_Doc"
        Me.Tb_Doc.Size = New System.Drawing.Size(55, 20)
        Me.Tb_Doc.TabIndex = 853
        '
        'Tb_Diario
        '
        Me.Tb_Diario.Location = New System.Drawing.Point(100, 13)
        Me.Tb_Diario.MaxLength = 4
        Me.Tb_Diario.Name = "Tb_Diario"
        Me.Tb_Diario.Size = New System.Drawing.Size(55, 20)
        Me.Tb_Diario.TabIndex = 852
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 802
        Me.Label2.Text = "TpDoc"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.TabIndex = 801
        Me.Label1.Text = "Diário"
        '
        'Tb_Folder
        '
        Me.Tb_Folder.Enabled = False
        Me.Tb_Folder.Location = New System.Drawing.Point(100, 102)
        Me.Tb_Folder.MaxLength = 0
        Me.Tb_Folder.Name = "Tb_Folder"
        Me.Tb_Folder.Size = New System.Drawing.Size(455, 20)
        Me.Tb_Folder.TabIndex = 798
        '
        'lb_Pasta
        '
        Me.lb_Pasta.Location = New System.Drawing.Point(15, 102)
        Me.lb_Pasta.Name = "lb_Pasta"
        Me.lb_Pasta.Size = New System.Drawing.Size(69, 20)
        Me.lb_Pasta.TabIndex = 799
        Me.lb_Pasta.Text = "Excel"
        '
        'Bt_Folder
        '
        Me.Bt_Folder.CausesValidation = False
        Me.Bt_Folder.Location = New System.Drawing.Point(556, 101)
        Me.Bt_Folder.Name = "Bt_Folder"
        Me.Bt_Folder.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Folder.TabIndex = 855
        Me.Bt_Folder.TabStop = False
        Me.Bt_Folder.Text = "..."
        Me.Bt_Folder.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Folder.UseVisualStyleBackColor = True
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 144)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(907, 324)
        Me.Grid.TabIndex = 809
        Me.Grid.TableDescriptor.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = True
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(837, 474)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 812
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'btCancGerar
        '
        Me.btCancGerar.Location = New System.Drawing.Point(86, 474)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(75, 23)
        Me.btCancGerar.TabIndex = 811
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        '
        'BtGerar
        '
        Me.BtGerar.Location = New System.Drawing.Point(5, 474)
        Me.BtGerar.Name = "BtGerar"
        Me.BtGerar.Size = New System.Drawing.Size(75, 23)
        Me.BtGerar.TabIndex = 810
        Me.BtGerar.Text = "&Gerar"
        Me.BtGerar.UseVisualStyleBackColor = True
        '
        'FrmBancos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(917, 506)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.btCancGerar)
        Me.Controls.Add(Me.BtGerar)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBancos"
        Me.Text = "Importação Bancos"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Lb_Conta As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Bt_Conta As Button
    Friend WithEvents Tb_Conta As TextBox
    Friend WithEvents Lb_Diario As Label
    Friend WithEvents Lb_Doc As Label
    Friend WithEvents Bt_Doc As Button
    Friend WithEvents Bt_Diario As Button
    Friend WithEvents Tb_Doc As TextBox
    Friend WithEvents Tb_Diario As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Tb_Folder As TextBox
    Friend WithEvents lb_Pasta As Label
    Friend WithEvents Bt_Folder As Button
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Bt_sair As Button
    Friend WithEvents btCancGerar As Button
    Friend WithEvents BtGerar As Button
End Class
