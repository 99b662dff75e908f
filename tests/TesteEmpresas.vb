Imports System.IO

Public Class TesteEmpresas

    ''' <summary>
    ''' The fields are set through Text directly, with no key press, so only the confirm button's
    ''' own checks run.
    ''' </summary>
    Private Function Confirma(ByVal frm As FrmNovaEmpresa, ByVal sServidor As String, ByVal sUtilizador As String, ByVal sSenha As String, ByVal sBD As String) As List(Of String)
        frm.Tb_Servidor.Text = sServidor
        frm.Tb_Utilizador.Text = sUtilizador
        frm.Tb_Senha.Text = sSenha
        frm.Tb_Empresa.Text = sBD
        Return Dialogos(Sub() frm.Bt_Conf.PerformClick())
    End Function

    ''' <summary>
    ''' A new form is used and disposed for each registration, so no state carries over between
    ''' calls.
    ''' </summary>
    Private Function NovaEmpresa(ByVal sBD As String, Optional ByVal sSenha As String = Senha) As List(Of String)
        Using frm As New FrmNovaEmpresa
            frm.Show()
            Return Confirma(frm, "localhost", Utilizador, sSenha, sBD)
        End Using
    End Function

    <Fact>
    Public Sub NovaEmpresa_TestaALigacaoEGravaUmaLinha()
        Prepara()
        Assert.Equal({"Parâmetros gravados e teste de ligação à Empresa efetuado!"}, NovaEmpresa(BD))

        ' The registry line holds year, database, user, password, server and company name
        ' separated by ";;"; the password field must differ from the plain one.
        Dim linha As String() = Split(File.ReadAllLines(Pasta & "isi_Empresas_Bancos_CALVITOR.txt").Single(), ";;")
        Assert.Equal({"2026", BD, Utilizador, "localhost", "Empresa Teste"}, {linha(0), linha(1), linha(2), linha(4), linha(5)})
        Assert.NotEqual(Senha, linha(3))
    End Sub

    <Fact>
    Public Sub NovaEmpresa_VaziaRepetidaOuErradaDaASuaMensagem()
        Prepara()
        Dim sLigacao As String = mySession.ConnectionString
        Using frm As New FrmNovaEmpresa
            frm.Show()
            Assert.Equal({"Parâmetros não preenchidos!"}, Confirma(frm, "", "", "", ""))
            ' A wrong password gives its message and must leave the session's connection string
            ' unchanged.
            Assert.Equal({"Parâmetros errados!!"}, Confirma(frm, "localhost", Utilizador, "errada", BD))
            Assert.Equal(sLigacao, mySession.ConnectionString)
            frm.Bt_Cancelar.PerformClick()
            ' Cancel clears all four fields.
            Assert.Equal("", frm.Tb_Servidor.Text & frm.Tb_Utilizador.Text & frm.Tb_Senha.Text & frm.Tb_Empresa.Text)
        End Using
        NovaEmpresa(BD)
        ' The same name in upper case still counts as registered, so the file keeps one line.
        Assert.Equal({"Empresa já registada!"}, NovaEmpresa(BD.ToUpper()))
        Assert.Single(File.ReadAllLines(Pasta & "isi_Empresas_Bancos_CALVITOR.txt"))
    End Sub

    <Fact>
    Public Sub SelecionarEmpresa_ListaAsRegistadasEODuploCliqueLigaADevolveONome()
        Prepara()
        Dim main As New FrmMain
        main.Show()
        NovaEmpresa("calvitor_demo")
        NovaEmpresa(BD)
        ' A registered company whose login no longer works.
        GravaEmpresa("2026;;" & BD & ";;ninguem;;" & New Geral.Base().Encripta(Senha) & ";;localhost;;Sem Acesso", Pasta)

        Using frm As New FrmSelEmpresa
            frm.Show()
            ' A failed login leaves inEmpresa unset, keeps the form open and does not write the
            ' bad user to the settings file.
            Assert.Equal({"Parâmetros errados!!"}, Dialogos(Sub() DuploClique(frm.Grid, 2)))
            Assert.Null(frm.inEmpresa)
            Assert.True(frm.Visible)
            Assert.NotEqual("ninguem", Ini.Ler("SQL", "Username"))
        End Using

        Dim nomes As New List(Of Object)
        Dialogos(Sub() main.Mn_SelEmpresa.PerformClick(),
                 Sub(f)
                     Dim grelha As DataGridView = CType(f, FrmSelEmpresa).Grid
                     nomes.AddRange(grelha.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("NomeEmpresa").Value))
                     ' Row 1 is "Empresa Teste"; choosing it sets the main title, enables Bancos
                     ' and stores the database in the session and settings.
                     DuploClique(grelha, 1)
                 End Sub)

        Assert.Equal({"Empresa Demo, Lda", "Empresa Teste", "Sem Acesso"}, nomes)
        Assert.Equal("Bancos CALVITOR - Empresa Teste", main.Text)
        Assert.True(main.Mn_Bancos.Enabled)
        Assert.Equal(BD, mySession.NomeBaseDados)
        Assert.Equal(BD, Ini.Ler("SQL", "Empresa"))
        Assert.Equal("Empresa Teste", New Cl_Dados().LerNomeEmpresa().Rows(0)("Valor"))
        main.Close()
    End Sub

    <Fact>
    Public Sub CarregaEmpresas_LeOFicheiroEPedeAPastaAteHaverResposta()
        Prepara()
        GravaEmpresa("2026;;bd1;;u;;p;;s;;Empresa Um", Pasta)
        ' The blank line between the two records is skipped; both arrays come back with Nothing at
        ' index 0 and the records at 1 and 2.
        File.AppendAllText(Pasta & "isi_Empresas_Bancos_CALVITOR.txt", vbNewLine)
        GravaEmpresa("2025;;bd2;;u;;p;;s;;Empresa Dois", Pasta)
        Dim sPasta As String = "", Param As String() = {""}, sRegistos As String() = {""}, sEmpresas As String() = {""}
        CarregaEmpresas(sPasta, Param, sRegistos, sEmpresas)
        Assert.Equal(Pasta, sPasta)
        Assert.Equal({Nothing, "bd1", "bd2"}, Param)
        Assert.Equal({Nothing, "Empresa Um", "Empresa Dois"}, sEmpresas)

        ' With the shared folder setting empty, a "Pasta Comum" prompt opens; the first answer ""
        ' is refused and asked again, and the second creates the folder, gets "\" appended and is
        ' saved.
        Ini.Escrever("Diversos", "PastaComum", "")
        Dim sNova As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim respostas As New Queue(Of String)({"", sNova})
        Dim titulos As List(Of String) = Dialogos(Sub() CarregaEmpresas(sPasta, Param, sRegistos, sEmpresas),
                                                  Sub(f)
                                                      f.Controls.OfType(Of TextBox)().Single().Text = respostas.Dequeue()
                                                      f.DialogResult = DialogResult.OK
                                                  End Sub)
        Assert.Equal({"Pasta Comum", "Pasta Comum"}, titulos)
        Assert.Equal(sNova & "\", sPasta)
        Assert.Equal(sPasta, Ini.Ler("Diversos", "PastaComum"))
        Assert.True(Directory.Exists(sNova))
        ' The new folder has no registry file, so no company names are loaded.
        Assert.Equal({Nothing}, sEmpresas)
    End Sub

End Class
