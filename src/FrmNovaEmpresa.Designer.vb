<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNovaEmpresa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNovaEmpresa))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Tb_Empresa = New System.Windows.Forms.TextBox()
        Me.Tb_Senha = New System.Windows.Forms.TextBox()
        Me.Tb_Utilizador = New System.Windows.Forms.TextBox()
        Me.Tb_Servidor = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lb_Ano = New System.Windows.Forms.Label()
        Me.Bt_Cancelar = New System.Windows.Forms.Button()
        Me.Bt_Sair = New System.Windows.Forms.Button()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Tb_Empresa)
        Me.GroupBox1.Controls.Add(Me.Tb_Senha)
        Me.GroupBox1.Controls.Add(Me.Tb_Utilizador)
        Me.GroupBox1.Controls.Add(Me.Tb_Servidor)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lb_Ano)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(447, 276)
        Me.GroupBox1.TabIndex = 186
        Me.GroupBox1.TabStop = False
        '
        'Tb_Empresa
        '
        Me.Tb_Empresa.Location = New System.Drawing.Point(122, 200)
        Me.Tb_Empresa.MaxLength = 50
        Me.Tb_Empresa.Name = "Tb_Empresa"
        Me.Tb_Empresa.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Empresa.TabIndex = 830
        '
        'Tb_Senha
        '
        Me.Tb_Senha.Location = New System.Drawing.Point(122, 159)
        Me.Tb_Senha.MaxLength = 50
        Me.Tb_Senha.Name = "Tb_Senha"
        Me.Tb_Senha.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Senha.TabIndex = 829
        Me.Tb_Senha.UseSystemPasswordChar = True
        '
        'Tb_Utilizador
        '
        Me.Tb_Utilizador.Location = New System.Drawing.Point(122, 120)
        Me.Tb_Utilizador.MaxLength = 50
        Me.Tb_Utilizador.Name = "Tb_Utilizador"
        Me.Tb_Utilizador.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Utilizador.TabIndex = 828
        '
        'Tb_Servidor
        '
        Me.Tb_Servidor.Location = New System.Drawing.Point(122, 78)
        Me.Tb_Servidor.MaxLength = 50
        Me.Tb_Servidor.Name = "Tb_Servidor"
        Me.Tb_Servidor.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Servidor.TabIndex = 827
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(22, 199)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 20)
        Me.Label3.TabIndex = 187
        Me.Label3.Text = "Empresa (BD)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(22, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 20)
        Me.Label2.TabIndex = 186
        Me.Label2.Text = "Senha"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(22, 119)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 20)
        Me.Label1.TabIndex = 185
        Me.Label1.Text = "Utilizador"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lb_Ano
        '
        Me.lb_Ano.Location = New System.Drawing.Point(22, 77)
        Me.lb_Ano.Name = "lb_Ano"
        Me.lb_Ano.Size = New System.Drawing.Size(65, 20)
        Me.lb_Ano.TabIndex = 184
        Me.lb_Ano.Text = "Servidor"
        Me.lb_Ano.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Cancelar
        '
        Me.Bt_Cancelar.Location = New System.Drawing.Point(90, 294)
        Me.Bt_Cancelar.Name = "Bt_Cancelar"
        Me.Bt_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Cancelar.TabIndex = 912
        Me.Bt_Cancelar.Text = "Ca&ncelar"
        Me.Bt_Cancelar.UseVisualStyleBackColor = True
        '
        'Bt_Sair
        '
        Me.Bt_Sair.CausesValidation = False
        Me.Bt_Sair.Location = New System.Drawing.Point(377, 294)
        Me.Bt_Sair.Name = "Bt_Sair"
        Me.Bt_Sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Sair.TabIndex = 913
        Me.Bt_Sair.Text = "&Sair"
        Me.Bt_Sair.UseVisualStyleBackColor = True
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(5, 294)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 911
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'FrmNovaEmpresa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 321)
        Me.Controls.Add(Me.Bt_Cancelar)
        Me.Controls.Add(Me.Bt_Sair)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmNovaEmpresa"
        Me.Text = "Nova Empresa"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Tb_Empresa As TextBox
    Friend WithEvents Tb_Senha As TextBox
    Friend WithEvents Tb_Utilizador As TextBox
    Friend WithEvents Tb_Servidor As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lb_Ano As Label
    Friend WithEvents Bt_Cancelar As Button
    Friend WithEvents Bt_Sair As Button
    Friend WithEvents Bt_Conf As Button
End Class
