''' <summary>
''' The main window. Other forms read FrmMain.Icon through the default instance, which builds a
''' second FrmMain, so the session is created in Load and the constructor does nothing more.
''' </summary>
Public Class FrmMain

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mySession = New cl_sessao
        mySession.FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\BancosCALVITOR.isi"
        Me.Text = sNomeAplicacao
    End Sub

    Private Sub Mn_SelEmpresa_Click(sender As Object, e As EventArgs) Handles Mn_SelEmpresa.Click
        Using frm As New FrmSelEmpresa
            frm.ShowDialog(Me)
            If frm.inEmpresa IsNot Nothing Then
                mySession.Empresa_Uso_Nome = frm.inEmpresa
                Me.Text = sNomeAplicacao & " - " & frm.inEmpresa
                Mn_Bancos.Enabled = True
            End If
        End Using
    End Sub

    Private Sub Mn_NovaEmpresa_Click(sender As Object, e As EventArgs) Handles Mn_NovaEmpresa.Click
        Using frm As New FrmNovaEmpresa
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub Mn_Bancos_Click(sender As Object, e As EventArgs) Handles Mn_Bancos.Click
        Using frm As New FrmBancos
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub Mn_Sair_Click(sender As Object, e As EventArgs) Handles Mn_Sair.Click
        Me.Close()
    End Sub

End Class
