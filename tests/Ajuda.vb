Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test shares: the test company, its settings and a way to answer the dialogs.
''' </summary>
Friend Module Ajuda

    Friend Const Utilizador As String = "calvitor", Senha As String = "calvitor2026", BD As String = "calvitor_teste"
    Friend ReadOnly Dados As String = Path.Combine(Path.GetDirectoryName(GetType(Ajuda).Assembly.Location), "data")
    Friend Pasta As String

    ''' <summary>
    ''' A session on the test company with its rows reset, and a new empty shared folder saved in
    ''' the per-user settings file, as the program reads them.
    ''' </summary>
    Friend Sub Prepara()
        mySession = New cl_sessao
        Dim sCon As String = ""
        Assert.True(New Geral.Base().LigacaoBaseDados(sCon, "localhost", Utilizador, Senha, BD, ""))
        mySession.ConnectionString = sCon
        Executa("base.sql")

        Pasta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "\"
        Directory.CreateDirectory(Pasta)
        Ini.Escrever("Diversos", "PastaComum", Pasta)
    End Sub

    ''' <summary>
    ''' Runs a file of data\ on the test company, in one transaction.
    ''' </summary>
    Friend Sub Executa(ByVal sFicheiro As String)
        Dim sql As New List(Of String)(File.ReadAllText(Path.Combine(Dados, sFicheiro)).Split(";"c))
        Assert.True(New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString}.ExecutaSqlEmTransacao(sql))
    End Sub

    Friend Function Ini() As Geral.ini
        Return New Geral.ini With {.FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\BancosCALVITOR.isi"}
    End Function

    ''' <summary>
    ''' Runs acao while a timer answers each dialog it opens: a message box with resposta, any other
    ''' form through trata (closed when there is none). Returns the message boxes' texts and the
    ''' other forms' titles, in order.
    ''' </summary>
    Friend Function Dialogos(ByVal acao As Action, Optional ByVal trata As Action(Of Form) = Nothing, Optional ByVal resposta As DialogResult = DialogResult.OK) As List(Of String)
        Dim textos As New List(Of String)
        Dim vistos As New HashSet(Of Form)
        Dim relogio As New Timer With {.Interval = 50}
        AddHandler relogio.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.Modal AndAlso f.Visible AndAlso vistos.Add(f) Then
                        Dim campo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If campo IsNot Nothing Then
                            textos.Add(CStr(campo.GetValue(f)))
                            f.DialogResult = resposta
                        Else
                            textos.Add(f.Text)
                            If trata Is Nothing Then f.Close() Else trata(f)
                        End If
                    End If
                Next
            End Sub
        relogio.Start()
        Try
            acao()
        Finally
            relogio.Dispose()
        End Try
        Return textos
    End Function

    ''' <summary>
    ''' Types into a text box the way a key press does, so the form's check runs on leaving it.
    ''' </summary>
    Friend Sub Escreve(ByVal campo As TextBox, ByVal sTexto As String)
        campo.Text = sTexto
        Protegido(campo, "OnKeyPress", New KeyPressEventArgs("x"c))
    End Sub

    ''' <summary>
    ''' Leaves the field; True when its check keeps the focus there.
    ''' </summary>
    Friend Function Sai(ByVal campo As Control) As Boolean
        Dim e As New System.ComponentModel.CancelEventArgs
        Protegido(campo, "OnValidating", e)
        Return e.Cancel
    End Function

    ''' <summary>
    ''' Double-clicks a grid's data row.
    ''' </summary>
    Friend Sub DuploClique(ByVal grelha As DataGridView, ByVal iLinha As Integer)
        grelha.CurrentCell = grelha.Rows(iLinha).Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
        Protegido(grelha, "OnCellDoubleClick", New DataGridViewCellEventArgs(grelha.CurrentCell.ColumnIndex, iLinha))
    End Sub

    Friend Sub Protegido(ByVal objeto As Object, ByVal sMetodo As String, ByVal e As EventArgs)
        objeto.GetType().GetMethod(sMetodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(objeto, {e})
    End Sub

End Module
