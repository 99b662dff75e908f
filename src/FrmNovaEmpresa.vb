' Registers a new company connection: on confirm the form rejects a database name already in
' Param, test-connects with the typed server, user, password and database, reads the company name
' and processing year, and saves one record through GravaEmpresa. CarregaEmpresas is passed the
' shared sPasta, Param and sRegistos on load and again after each save. During the test,
' mySession.ConnectionString points at the new database, and the confirm handler then restores the
' earlier value.
Option Explicit On

Imports System.Data.SqlClient

Public Class FrmNovaEmpresa

    Private myQueroSair As Boolean = False
    Private bValidar As Boolean = False
    Dim sPasta As String
    Dim Param As String()
    Dim sRegistos As String()
    Dim oDados As New Cl_Dados

    Private Sub FrmNovaEmpresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sPastasTrabalho As String() = New String(0) {}

        ' Centres the form in the screen working area using integer division; a 1040-pixel-high
        ' area and a 400-pixel form give Top = 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.Icon = FrmMain.Icon
        ' Lets the form's KeyDown see Enter and Escape before the focused text box does.
        Me.KeyPreview = True
        Call Limpar()
        Call CarregaEmpresas(sPasta, Param, sRegistos, sPastasTrabalho)
    End Sub

    Public Sub Limpar()
        Tb_Servidor.Text = ""
        Tb_Utilizador.Text = ""
        Tb_Senha.Text = ""
        Tb_Empresa.Text = ""
    End Sub

    Private Sub FrmNovaEmpresa_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Enter moves focus to the next control and Escape to the previous one; suppressing the
        ' key stops it from reaching the text box.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            System.Windows.Forms.SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        Dim bOk As Boolean = True
        Dim sLinha As String
        Dim iResultado As Integer
        Dim sNomeEmpresa As String = String.Empty
        Dim oEncr As New Geral.Base
        Dim sAnoProc As String = String.Empty

        ' Stops only when all four boxes are empty; a partly filled form goes on to the connection
        ' test, which decides success.
        If Tb_Servidor.Text = "" And Tb_Utilizador.Text = "" And Tb_Senha.Text = "" And Tb_Empresa.Text = "" Then
            MsgBox("Parâmetros não preenchidos!", MsgBoxStyle.Information, "Bancos CALVITOR")
            Exit Sub
        End If

        'Verifica se a empresa já existe!
        For iResultado = 1 To UBound(Param, 1)
            ' Comparison ignores case and starts at index 1, so element 0 of Param is never
            ' checked.
            If UCase(Param(iResultado)) = UCase(Tb_Empresa.Text) Then
                MsgBox("Empresa já registada!", MsgBoxStyle.Information, "Bancos CALVITOR")
                Exit Sub
            End If
        Next

        ' Kept because LigarBD repoints the session at the tested database before reading from it.
        Dim sStringConexao As String = mySession.ConnectionString

        'Testa ligação e queries
        LigarBD(bOk, sNomeEmpresa, sAnoProc)

        'Volta a colocar a ligação do ficheiro
        mySession.ConnectionString = sStringConexao

        If bOk = True Then
            sLinha = ""
            ' One record with six fields split by ";;": year;;database;;user;;encrypted
            ' password;;server;;company name, e.g. "2023;;DB01;;sa;;<encrypted>;;SRV1;;ACME".
            sLinha = sLinha & sAnoProc & ";;"
            sLinha = sLinha & Tb_Empresa.Text & ";;"
            sLinha = sLinha & Tb_Utilizador.Text & ";;"
            sLinha = sLinha & oEncr.Encripta(Tb_Senha.Text) & ";;"
            sLinha = sLinha & Tb_Servidor.Text & ";;"
            sLinha = sLinha & sNomeEmpresa

            Call GravaEmpresa(sLinha, sPasta)
            ' Reloaded so the duplicate check also sees the company just saved.
            Call CarregaEmpresas(sPasta, Param, sRegistos, New String(0) {})

            MsgBox("Parâmetros gravados e teste de ligação à Empresa efetuado!", MsgBoxStyle.Information, "Bancos CALVITOR")

            'Limpa campos
            Call Limpar()
        Else
            MsgBox("Parâmetros errados!!", MsgBoxStyle.Information, "Bancos CALVITOR")
        End If

        Tb_Servidor.Select()
    End Sub

    Private Sub Bt_Cancelar_Click(sender As Object, e As EventArgs) Handles Bt_Cancelar.Click
        Call Limpar()
        Tb_Servidor.Select()
    End Sub

    Private Sub Bt_Sair_Click(sender As Object, e As EventArgs) Handles Bt_Sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    Private Sub FrmNovaEmpresa_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Setting Cancel to False lets every close proceed, whether it comes from Sair or from the
        ' window itself.
        myQueroSair = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Results come back through the ByRef arguments. Any exception, whether from opening the
    ''' connection or from either read, sets bOk to False, and name and year may already be partly
    ''' filled.
    ''' </summary>
    Public Sub LigarBD(ByRef bOk As Boolean, ByRef sNomeEmpresa As String, ByRef sAnoProc As String)
        Dim sConnectionEstrutura As String
        Dim dTable As DataTable

        sConnectionEstrutura = ConstruirConnectionString(Tb_Servidor.Text, Tb_Utilizador.Text, Tb_Senha.Text, Tb_Empresa.Text)

        Try
            Using ligacao As New SqlConnection(sConnectionEstrutura)
                ' Opening and closing a connection proves that the server, credentials and catalog
                ' are accepted before anything is read.
                ligacao.Open()
                ligacao.Close()
            End Using
            bOk = True

            mySession.ConnectionString = sConnectionEstrutura

            'Vai buscar nome empresa
            dTable = oDados.LerNomeEmpresa()
            If dTable.Rows.Count > 0 Then
                ' Takes the Valor column of the first row, and an empty result gives "". The year
                ' at 140 follows the same rule.
                sNomeEmpresa = CStr(dTable.Rows(0).Item("Valor"))
            Else
                sNomeEmpresa = ""
            End If

            'Vai buscar ano procesamento
            dTable = oDados.LerAnoProc()
            If dTable.Rows.Count > 0 Then
                sAnoProc = CStr(dTable.Rows(0).Item("Valor"))
            Else
                sAnoProc = ""
            End If

        Catch ex As Exception
            bOk = False
        End Try

    End Sub

    Private Function ConstruirConnectionString(ByVal sServidor As String, ByVal sUser As String, sPassword As String, ByVal sEmpresa As String) As String
        Dim sConnectionString As String = String.Empty
        ' Each value is trimmed, the password included, so a server typed " SRV1 " becomes "Data
        ' Source=SRV1;". ProductName becomes the Application Name.
        sConnectionString = "Data Source=" & sServidor.Trim & ";Initial Catalog=" & sEmpresa.Trim & ";persist security info=True; Application Name=" & My.Application.Info.ProductName & ";User ID=" & sUser.Trim & ";Password=" & sPassword.Trim
        Return sConnectionString
    End Function
End Class
