''' <summary>
''' Opens the main window on the reset test company, checks its title and settings path, that both
''' company menus open their dialogs while Bancos stays disabled, and that Sair disposes it.
''' </summary>
Public Class TesteMain

    <Fact>
    Public Sub Arranque_AbreAJanelaESeuMenuChegaAosEcras()
        Prepara()
        Dim frm As New FrmMain
        frm.Show()
        Assert.Equal("Bancos CALVITOR", frm.Text)
        Assert.EndsWith("\Lorveno\BancosCALVITOR.isi", mySession.FicheiroIni)

        Assert.Equal({"Nova Empresa"}, Dialogos(Sub() frm.Mn_NovaEmpresa.PerformClick()))
        Assert.False(frm.Mn_Bancos.Enabled)
        Assert.Equal({"Selecionar Empresa"}, Dialogos(Sub() frm.Mn_SelEmpresa.PerformClick()))
        Assert.False(frm.Mn_Bancos.Enabled)

        frm.Mn_Sair.PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub

End Class
