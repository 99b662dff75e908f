' Lists the companies stored in a shared text file as grid rows and lets the user double-click one
' to connect to its database. On load, Limpar hides the grid. CarregaDados then gets the
' ";;"-separated records from CarregaEmpresas, rebuilds DtEmpresas with BuildDataTable and fills
' it row by row. CarregaGrelha binds and styles the grid. A double-click decrypts the row's stored
' credentials and tests them with LigacaoBaseDados. On success it writes them to the per-user
' settings file and to the shared mySession, reads the company name into inEmpresa and closes the
' form.
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Drawing
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms
Imports Geral

Public Class FrmSelEmpresa

    ''' <summary>
    ''' Assigned only by a successful double-click selection: the company name read from the newly
    ''' connected database, or an empty string when that query returns no rows.
    ''' </summary>
    Public inEmpresa As String
    Dim oDados As New Cl_Dados
    ''' <summary>
    ''' BuildDataTable replaces this instance, so the grid must be bound only after CarregaDados has
    ''' run, as the Load handler does.
    ''' </summary>
    Dim DtEmpresas As New DataTable
    Dim myQueroSair As Boolean = False

    Private Sub FrmSelEmpresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centres the form in the working area with integer division, e.g. a 1040-pixel-high area
        ' and a 400-pixel-high form give Top = 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.Icon = FrmMain.Icon

        ' Lets FrmSelEmpresa_KeyDown see Enter and Escape before the focused control does.
        Me.KeyPreview = True

        Me.Text = "Selecionar Empresa"

        ' The order matters: Limpar hides the grid, CarregaDados shows it again only when records
        ' exist, and CarregaGrelha needs the columns that BuildDataTable creates.
        Limpar()

        CarregaDados()
        CarregaGrelha()

    End Sub
    Sub Limpar()
        Grid.Visible = False
        lb_Texto.Visible = False

    End Sub
    Sub CarregaDados()
        Dim sPasta As String = String.Empty
        ' One-slot arrays, because CarregaEmpresas keeps index 0 as an empty placeholder and
        ' stores records from index 1. If the file has no non-blank lines, sRegistos keeps this
        ' single slot.
        Dim Param() As String = New String(0) {}
        Dim sRegistos() As String = New String(0) {}
        Dim Ct As Int16
        Dim sEmpresas() As String = New String(0) {}

        CarregaEmpresas(sPasta, Param, sRegistos, sEmpresas)
        BuildDataTable()
        ' UBound greater than 0 means at least one record, since slot 0 never holds one.
        If UBound(sRegistos) > 0 Then
            Grid.Visible = True
            For Ct = 1 To UBound(sRegistos)
                ' Each line needs at least six ";;"-separated fields, in the order Ano, BD,
                ' Utilizador, Password, Servidor, NomeEmpresa. The password field stays encrypted
                ' here and is decrypted only on selection.
                Dim sRegisto() As String = Split(sRegistos(Ct), ";;")
                Dim dRow As DataRow = DtEmpresas.NewRow()

                dRow.Item("Ano") = sRegisto(0)
                dRow.Item("BD") = sRegisto(1)
                dRow.Item("Utilizador") = sRegisto(2)
                dRow.Item("Password") = sRegisto(3)
                dRow.Item("Servidor") = sRegisto(4)
                dRow.Item("NomeEmpresa") = sRegisto(5)

                DtEmpresas.Rows.Add(dRow)
            Next
        End If
    End Sub
    Sub BuildDataTable()
        ' A new table, not a cleared one, so every call starts empty with six string columns.
        DtEmpresas = New DataTable

        DtEmpresas.Columns.Add("Ano", GetType(String))
        DtEmpresas.Columns.Add("BD", GetType(String))
        DtEmpresas.Columns.Add("Utilizador", GetType(String))
        DtEmpresas.Columns.Add("Password", GetType(String))
        DtEmpresas.Columns.Add("Servidor", GetType(String))
        DtEmpresas.Columns.Add("NomeEmpresa", GetType(String))

    End Sub

    Sub CarregaGrelha()
        ' False for all three blocks adding, deleting and editing records, so the grid acts as a
        ' read-only picker.
        ActGrelha(False, False, False)
        ActGrelhaCampos()

    End Sub
    Sub ActGrelha(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Me.Grid
            .GridVisualStyles = GridVisualStyles.Office2016White
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = True
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = System.Windows.Forms.BorderStyle.None
        End With

    End Sub
    Sub ActGrelhaCampos()

        With Me.Grid
            .DataSource = DtEmpresas
            ' Selection highlights whole rows with an alpha-blended blue, and
            ' ListBoxSelectionMode.One allows one row at a time.
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.Blue
            .TopLevelGroupOptions.ShowCaption = False

            ' GridDynamicFilter together with ShowFilterBar adds a filter row above the records.
            ' The loop below enables it for each column but turns off the custom-filter choice.
            Dim dynamicFilter As New Syncfusion.GridHelperClasses.GridDynamicFilter
            dynamicFilter.WireGrid(Me.Grid)
            .TopLevelGroupOptions.ShowFilterBar = True

            ' Allow all columns to filter
            Dim descriptor As GridColumnDescriptor
            For Each descriptor In .TableDescriptor.Columns
                descriptor.AllowFilter = True
                descriptor.FilterRowOptions.AllowCustomFilter = False
            Next

            ' Only Ano and NomeEmpresa stay visible. The other four columns remain in the bound
            ' data, so the double-click handler can still read them through record.GetValue.
            .TableDescriptor.Columns("Ano").Width = 100
            .TableDescriptor.Columns("Ano").HeaderText = "Ano Proc."
            .TableDescriptor.Columns("Ano").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Ano").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Ano").ReadOnly = True

            .TableDescriptor.Columns("BD").Width = 70
            .TableDescriptor.Columns("BD").HeaderText = "BD"
            .TableDescriptor.Columns("BD").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("BD").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Removing a column from VisibleColumns hides it on screen without dropping the field
            ' from DtEmpresas.
            .TableDescriptor.VisibleColumns.Remove("BD")

            .TableDescriptor.Columns("Utilizador").Width = 70
            .TableDescriptor.Columns("Utilizador").HeaderText = "Utilizador"
            .TableDescriptor.Columns("Utilizador").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Utilizador").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.VisibleColumns.Remove("Utilizador")

            .TableDescriptor.Columns("Password").Width = 70
            .TableDescriptor.Columns("Password").HeaderText = "Password"
            .TableDescriptor.Columns("Password").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Password").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.VisibleColumns.Remove("Password")

            .TableDescriptor.Columns("Servidor").Width = 70
            .TableDescriptor.Columns("Servidor").HeaderText = "Servidor"
            .TableDescriptor.Columns("Servidor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Servidor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.VisibleColumns.Remove("Servidor")

            .TableDescriptor.Columns("NomeEmpresa").Width = 400
            .TableDescriptor.Columns("NomeEmpresa").HeaderText = "Nome Empresa"
            .TableDescriptor.Columns("NomeEmpresa").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeEmpresa").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NomeEmpresa").ReadOnly = True

        End With
    End Sub
    ''' <summary>
    ''' Also called at the end of a successful selection to close the form after inEmpresa is set.
    ''' </summary>
    Private Sub Bt_Sair_Click(sender As Object, e As EventArgs) Handles Bt_Sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing is never cancelled, so every close path, including the title-bar button, ends the
    ''' form.
    ''' </summary>
    Private Sub FrmSelEmpresa_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub
    ''' <summary>
    ''' Enter moves focus forward like Tab, and Escape moves it back like Shift+Tab instead of
    ''' closing the form.
    ''' </summary>
    Private Sub FrmSelEmpresa_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True ' Stops the annoying "Bling"
            SendKeys.Send("{TAB}")
        End If

        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True ' Stops the annoying "Bling"
            SendKeys.Send("+{TAB}")
        End If
    End Sub
    Private Sub Grid_TableControlCurrentCellControlDoubleClick(sender As Object, e As GridTableControlControlEventArgs) Handles Grid.TableControlCurrentCellControlDoubleClick

        Dim record As Record
        ' The current record is the row whose cell was double-clicked; its hidden fields are still
        ' readable by column name.
        record = e.TableControl.Table.CurrentRecord

        Dim BD As String
        Dim Utilizador As String
        Dim Password As String
        Dim Servidor As String
        Dim myModulo As String
        Dim myFile As String
        Dim oEncr As New Geral.Base
        Dim oDadosEmpresa As New Cl_Dados

        BD = record.GetValue("BD").ToString
        Utilizador = record.GetValue("Utilizador").ToString
        ' The company file holds the password encrypted. It is decrypted here for the connection
        ' test and encrypted again before it is written to the settings file.
        Password = oEncr.Desencripta(record.GetValue("Password").ToString)
        Servidor = record.GetValue("Servidor").ToString

        ' Builds the same per-user settings path that CarregaEmpresas reads for PastaComum, so
        ' both use one file.
        myModulo = "BancosCALVITOR"
        'Armazena o caminho do ficheiro de configurações
        myFile = (Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\Lorveno\" & myModulo & ".isi")
        'Inicia a actualização/gravação no ficheiro
        Dim ClassIni = New Geral.ini()
        ClassIni.FicheiroIni = myFile

        Dim sCon As String = String.Empty
        Dim oBase As New Geral.Base
        ' mySession must already be set, because its FicheiroIni is read here. The credentials
        ' and the session are updated only when the connection succeeds.
        If oBase.LigacaoBaseDados(sCon, Servidor, Utilizador, Password, BD, mySession.FicheiroIni) Then
            ' Written to the SQL section only after the connection test passes, with the password
            ' stored encrypted.
            ClassIni.Escrever("SQL", "Empresa", BD)
            ClassIni.Escrever("SQL", "Password", oEncr.Encripta(Password))
            ClassIni.Escrever("SQL", "Username", Utilizador)
            ClassIni.Escrever("SQL", "Servidor", Servidor)
            With mySession
                ' sCon, passed to LigacaoBaseDados above, becomes the session's connection string,
                ' while the session keeps the plain password.
                .ConnectionString = sCon
                .Servidor = Servidor
                .SqlUser = Utilizador
                .SqlPassword = Password
                .NomeBaseDados = BD
                ' Windows paths ignore case, so this names the same file that ClassIni writes.
                .FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\LORVENO\" & myModulo & ".isi"
            End With
        Else
            ' A failed connection selects nothing and leaves the list open.
            MsgBox("Parâmetros errados!!", MsgBoxStyle.Information, "Bancos CALVITOR")
            Exit Sub
        End If
        oBase = Nothing

        Dim Dt_Sql As DataTable
        ' Runs only after mySession holds the new connection details. The first row's Valor gives
        ' the name; no rows gives an empty string.
        Dt_Sql = oDadosEmpresa.LerNomeEmpresa()
        Dim sNomeEmpresa As String
        If Dt_Sql.Rows.Count > 0 Then

            sNomeEmpresa = Dt_Sql.Rows(0)("Valor")
        Else
            sNomeEmpresa = ""

        End If
        inEmpresa = sNomeEmpresa

        ' Reuses the exit handler to close the form once the selection is complete.
        Call Bt_Sair_Click(sender, e)

    End Sub

End Class
