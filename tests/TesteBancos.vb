Imports System.IO

''' <summary>
''' Each fact calls Prepara first, which resets the shared test company and settings file; the
''' assembly disables parallel runs, so facts cannot disturb one another's rows.
''' </summary>
Public Class TesteBancos

    ''' <summary>
    ''' FrmBancos with diary 1, document type 1 and the bank account typed and checked, and the
    ''' sheet loaded when one is named.
    ''' </summary>
    Private Function Bancos(Optional ByVal sFicheiro As String = Nothing) As FrmBancos
        Dim frm As New FrmBancos
        frm.Show()
        ' Fields are filled in screen order, each typed with Escreve and then left with Sai;
        ' Assert.False requires every check to let the focus go.
        For Each campo In {(frm.Tb_Diario, "1"), (frm.Tb_Doc, "1"), (frm.Tb_Conta, "12101")}
            Escreve(campo.Item1, campo.Item2)
            Assert.False(Sai(campo.Item1))
        Next
        If sFicheiro IsNot Nothing Then
            ' AbrirExcel must come before CarregaGrelha, which fills the grid from the opened
            ' sheet.
            frm.AbrirExcel(Path.Combine(Dados, sFicheiro))
            frm.CarregaGrelha()
        End If
        Return frm
    End Function

    Private Function Coluna(ByVal frm As FrmBancos, ByVal sNome As String) As List(Of String)
        ' Convert.ToString turns Nothing and DBNull into "", so empty cells compare equal to "".
        Return frm.Grid.Table.Records.Select(Function(r) Convert.ToString(r.GetValue(sNome))).ToList()
    End Function

    ''' <summary>
    ''' LnMov's lines as "account D/C amount", and RsMov's headers as "number month total".
    ''' </summary>
    Private Function Lancamentos() As List(Of String)
        Dim rec As New Cl_RecPag
        ' Ordering by NReg * 10 + NLin puts each header's lines together: NReg 1 with NLin 2 gives
        ' 12, which sorts before NReg 2 with NLin 1, which gives 21.
        Dim linhas As List(Of String) = rec.LerMovimento(0).Rows.Cast(Of DataRow)().OrderBy(Function(r) r("NReg") * 10 + r("NLin")).Select(Function(r) CStr(r("CConta") & " " & r("D_C") & " " & r("ValM") & " " & r("ValM_D") & "/" & r("ValM_C"))).ToList()
        ' Headers are read from 1 up to the N that LerProximoNReg returns, one LerCab call per
        ' number.
        For nReg As Integer = 1 To rec.LerProximoNReg().Rows(0)("N")
            Dim c As DataRow = rec.LerCab(nReg).Rows(0)
            linhas.Add(c("NInt") & " " & c("NMes") & " " & c("Cntb_D") & "/" & c("Cntb_C") & " " & c("TLan") & " " & c("NDoc1"))
        Next
        Return linhas
    End Function

    Private Function Saldo(ByVal sConta As String, ByVal sCampo As String) As Decimal
        ' The summary row holds one field per side and month; for example, account 2211 debited
        ' 150,25 in month 3 shows that amount in Deb3.
        Return New Cl_RecPag().LerAcConta(sConta).Rows(0)(sCampo)
    End Function

    <Fact>
    Public Sub Entradas_ConferidasPreenchemADescricao()
        Prepara()
        Dim frm As FrmBancos = Bancos()
        Assert.Equal({"Diário de Bancos", "Extrato Bancário", "Banco"}, {frm.Lb_Diario.Text, frm.Lb_Doc.Text, frm.Lb_Conta.Text})
    End Sub

    <Fact>
    Public Sub Entradas_DesconhecidaOuVaziaDaASuaMensagemEFicaNoCampo()
        Prepara()
        Dim frm As New FrmBancos
        frm.Show()
        ' Each case pairs a field, a bad or blank input and the one message expected; a single
        ' space in the diary counts as blank.
        For Each caso In {(frm.Tb_Diario, "9", "O Diário indicado não existe!"), (frm.Tb_Diario, " ", "O Diário é obrigatório!"),
                          (frm.Tb_Doc, "9", "O Documento indicado não existe!"), (frm.Tb_Doc, "", "O Documento é obrigatório!"),
                          (frm.Tb_Conta, "9", "A Conta indicada não existe!"), (frm.Tb_Conta, "", "A Conta Banco é obrigatória!")}
            Dim bFica As Boolean
            Escreve(caso.Item1, caso.Item2)
            ' Exactly one message box must appear, and Sai returning True means the focus stays in
            ' the field.
            Assert.Equal({caso.Item3}, Dialogos(Sub() bFica = Sai(caso.Item1)))
            Assert.True(bFica)
        Next
        ' A field left without typing in it is not checked.
        Assert.Empty(Dialogos(Sub() Assert.False(Sai(frm.Tb_Conta))))
    End Sub

    <Fact>
    Public Sub Validacoes_DaoOEstadoEADescricao()
        Prepara()
        Dim v As New Cl_Validacoes
        Assert.Equal({"2", "Diário de Bancos", "N"}, v.Diario("1"))
        Assert.Equal({"1", "Extrato Bancário"}, v.Documento("1"))
        Assert.Equal({"1", "Fornecedores"}, v.Conta("2211"))
        ' An unknown code gives a one-element array holding "0" instead of the state and
        ' description.
        Assert.Equal({"0", "0", "0"}, {v.Diario("2").Single(), v.Documento("2").Single(), v.Conta("2").Single()})
    End Sub

    <Fact>
    Public Sub Listas_DuploCliquePreencheOCampoEFecharDeixaComoEstava()
        Prepara()
        Dim frm As New FrmBancos
        frm.Show()
        ' The list form's title is what Dialogos returns; double-clicking its first row puts that
        ' code in the field.
        Assert.Equal({"Diários"}, Dialogos(Sub() frm.Bt_Diario.PerformClick(), Sub(f) DuploClique(CType(f, FrmLista).Grid, 0)))
        Assert.Equal("1", frm.Tb_Diario.Text)
        ' The pick leaves the field (with a Tab), which checks it.
        Assert.False(Sai(frm.Tb_Diario))
        Assert.Equal("Diário de Bancos", frm.Lb_Diario.Text)

        Assert.Equal({"Tipos de Documento"}, Dialogos(Sub() frm.Bt_Doc.PerformClick(), Sub(f) DuploClique(CType(f, FrmLista).Grid, 0)))
        Assert.Equal("1", frm.Tb_Doc.Text)

        frm.Tb_Conta.Text = "2211"
        ' Ctrl+L on the account field opens the "Contas" list; no handler is given, so Dialogos
        ' closes it and the typed "2211" must survive.
        Assert.Equal({"Contas"}, Dialogos(Sub() Protegido(frm.Tb_Conta, "OnKeyUp", New KeyEventArgs(Keys.Control Or Keys.L))))
        Assert.Equal("2211", frm.Tb_Conta.Text)
    End Sub

    <Fact>
    Public Sub Excel_CarregaUmXlsxEMarcaAsLinhasComErro()
        Prepara()
        Dim frm As FrmBancos = Bancos("extrato.xlsx")
        ' A row's Msg names each field that failed, joined by ";" when several fail, and Erro is
        ' "1" exactly on those rows.
        Assert.Equal({"", "Data", "NoDoc", "Conta", "Valor", "Data;NoDoc;Conta;Valor", ""}, Coluna(frm, "Msg"))
        Assert.Equal({"0", "1", "1", "1", "1", "1", "0"}, Coluna(frm, "Erro"))
        Assert.Equal({"05-03-2026", "32-13-2026"}, Coluna(frm, "Data").Take(2))
        Assert.Equal({"-150,25", "10", "10", "10", "0", "0", "200"}, Coluna(frm, "Valor"))
        Assert.Equal("1002", Coluna(frm, "NoDoc").Last())
        Assert.Equal({"Data", "NoDoc", "Conta", "Descr", "Valor", "Msg"}, frm.Grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).Select(Function(c) c.Name))
        ' Generating stays enabled although five rows have errors, because the first and last rows
        ' pass.
        Assert.True(frm.BtGerar.Enabled)
    End Sub

    <Fact>
    Public Sub Excel_GerarFicaAtivoSeAlgumaLinhaPassaMesmoQueAUltimaFalhe()
        Prepara()
        Executa("sem_juros.sql")
        Dim frm As FrmBancos = Bancos("extrato.xls")
        ' After sem_juros.sql only the third row fails, on Conta; after sem_contas.sql all three
        ' fail and generating is disabled.
        Assert.Equal({"", "", "Conta"}, Coluna(frm, "Msg"))
        Assert.True(frm.BtGerar.Enabled)
        Executa("sem_contas.sql")
        frm = Bancos("extrato.xls")
        Assert.Equal({"Conta", "Conta", "Conta"}, Coluna(frm, "Msg"))
        Assert.False(frm.BtGerar.Enabled)
    End Sub

    <Fact>
    Public Sub Excel_VerificaDatasENumeros()
        Dim frm As New FrmBancos
        For Each caso In {("05-03-2026", True), ("5/3/2026", True), ("05.03.2026", False), ("05-03/2026", False), ("2026", False), ("", False), ("a5-03-2026", False)}
            ' bCerto starts as the opposite of the expected answer, so the assertion only passes
            ' if TestaCampoData actually writes it.
            Dim bCerto As Boolean = Not caso.Item2
            frm.TestaCampoData(caso.Item1, bCerto)
            Assert.Equal(caso.Item2, bCerto)
        Next
        ' For example, "-12,50" with True passes, "-12.50" with False fails, "1 000" fails on the
        ' space and "" passes.
        For Each caso In {("-12,50", True, True), ("-12.50", False, False), ("1 000", True, False), ("12a", True, False), ("", True, True)}
            Assert.Equal(caso.Item3, frm.VerificaNumero(caso.Item1, caso.Item2))
        Next
    End Sub

    <Fact>
    Public Sub Gerar_LancaCadaLinhaComDebitoECreditoEActualizaOsSaldos()
        Prepara()
        Dim frm As FrmBancos = Bancos("extrato.xls")
        Assert.Equal({"Importação concluída com sucesso."}, Dialogos(Sub() frm.BtGerar.PerformClick()))
        ' Each sheet row posts two lines of the same amount, the other account on one side and
        ' bank 12101 on the other; the third row falls in month 4, so its totals land in Cre4 and
        ' Deb4.
        Assert.Equal({"2211 D 150,25 150,25/0,00", "12101 C 150,25 0,00/150,25",
                      "2111 C 200,50 0,00/200,50", "12101 D 200,50 200,50/0,00",
                      "6981 D 12,00 12,00/0,00", "12101 C 12,00 0,00/12,00",
                      "1 3 150,25/150,25 N TRF101", "2 3 200,50/200,50 N TRF102", "3 4 12,00/12,00 N TRF103"}, Lancamentos())
        Assert.Equal({150.25D, 200.5D, 150.25D, 12D, 200.5D, 12D},
                     {Saldo("2211", "Deb3"), Saldo("2111", "Cre3"), Saldo("12101", "Cre3"), Saldo("12101", "Cre4"), Saldo("12101", "Deb3"), Saldo("6981", "Deb4")})
        ' A successful import clears the diary field and hides the grid.
        Assert.Equal("", frm.Tb_Diario.Text)
        Assert.False(frm.Grid.Visible)
    End Sub

    <Fact>
    Public Sub Gerar_NumeraPorMesQuandoNIntMensalEContinuaEmNMaisUm()
        Prepara()
        Executa("mensal.sql")
        ' The second import has error rows, so Yes answers the "continue?" question and only its
        ' two passing rows are posted.
        Dialogos(Sub() Bancos("extrato.xls").BtGerar.PerformClick())
        Dialogos(Sub() Bancos("extrato.xlsx").BtGerar.PerformClick(), resposta:=DialogResult.Yes)
        ' Skip(10) drops the 6 + 4 movement lines, leaving the 5 headers; NInt is month * 100000
        ' plus a sequence per month, and the second import goes on from 300002 to 300003.
        Assert.Equal({"300001 3", "300002 3", "400001 4", "300003 3", "300004 3"}, Lancamentos().Skip(10).Select(Function(s) String.Join(" ", s.Split(" "c).Take(2))))
    End Sub

    <Fact>
    Public Sub Gerar_ComErrosPerguntaAntesENaoLancaAsErradas()
        Prepara()
        Dim frm As FrmBancos = Bancos("extrato.xlsx")
        ' No posts nothing; Yes posts only the two passing rows, so Skip(4) skips their four
        ' lines, and the second header takes its document number 1002 from the sheet.
        Assert.Equal({"Existem movimentos com erro!" & vbCrLf & "Pretende continuar?"}, Dialogos(Sub() frm.BtGerar.PerformClick(), resposta:=DialogResult.No))
        Assert.Empty(Lancamentos())
        Dialogos(Sub() frm.BtGerar.PerformClick(), resposta:=DialogResult.Yes)
        Assert.Equal({"1 3 150,25/150,25 N TRF001", "2 3 200,00/200,00 N 1002"}, Lancamentos().Skip(4))
    End Sub

    <Fact>
    Public Sub TestesFinais_RecusaContaDesconhecidaEDocumentoJaImportado()
        Prepara()
        Dialogos(Sub() Bancos("extrato.xls").BtGerar.PerformClick())
        Dim frm As FrmBancos = Bancos("extrato.xls")
        ' Importing the same sheet again refuses every row, switches the grid to ID and Mensagem
        ' columns, and leaves the 9 entries from the first import unchanged.
        Assert.Equal({"Verifique as anomalias!" & vbCrLf & "Os movimentos assinalados não foram importados."}, Dialogos(Sub() frm.BtGerar.PerformClick()))
        Assert.Equal({"TRF101", "TRF102", "TRF103"}, Coluna(frm, "ID"))
        Assert.Equal({"Documento já importado"}, Coluna(frm, "Obs").Distinct())
        Assert.Equal({"ID", "Mensagem"}, frm.Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))
        Assert.Equal(9, Lancamentos().Count)

        Dim bRecusa As Boolean, sErro As String = ""
        ' Both ByRef outputs are filled: bRecusa turns True and each failing check appends its
        ' message ending in ";".
        frm.TestesFinais(bRecusa, "9999", "8888", "TRF999", sErro)
        Assert.True(bRecusa)
        Assert.Equal("Conta não existente;Conta Banco não existente;", sErro)
    End Sub

End Class
