' Imports a bank statement spreadsheet and posts each valid line as a two-line accounting entry.
' The user first fills and validates a journal, a document type and a bank account, each of which
' can also be picked from a list with Ctrl+L, and then picks a workbook. AbrirExcel reads its
' first sheet into dtExcel, PreencheExcel checks each line into myExcel with per-field error
' flags, and the grid shows the result with failing lines in red. Gerar runs Processar, which
' rechecks each clean line through TestesFinais and writes movement lines, a header and monthly
' account totals through the shared oRecPag object. It then either resets the form or switches the
' grid to a list of refused documents.
Imports System.ComponentModel
Imports Geral
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.XlsIO

Public Class FrmBancos
    ''' <summary>
    ''' Gates the three Validating handlers. Typing, Enter and list picks set it, while Escape and
    ''' each handler's own exit clear it, so leaving a field backwards or without typing skips the
    ''' lookup.
    ''' </summary>
    Dim bValidar As Boolean = False
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Raw first worksheet as exported by AbrirExcel. PreencheExcel reads its columns by position:
    ''' 0 is the date, 2 the description, 3 the amount, 4 the account and 5 the document number.
    ''' </summary>
    Dim dtExcel As DataTable
    ''' <summary>
    ''' Checked rows bound to the grid. CriaExcel rebuilds it on each load, and Processar reads it
    ''' back through the grid records.
    ''' </summary>
    Dim myExcel As New DataTable
    ''' <summary>
    ''' True when at least one row passed PreencheExcel's checks, which decides whether Gerar is
    ''' enabled.
    ''' </summary>
    Dim bGerar As Boolean
    ''' <summary>
    ''' True when any row failed its checks; BtGerar_Click then asks before posting.
    ''' </summary>
    Dim bTemErros As Boolean
    ''' <summary>
    ''' Data-access object shared by the row checks, the final tests and every write in Processar.
    ''' </summary>
    Dim oRecPag As New Cl_RecPag

    ''' <summary>
    ''' Refused documents from the last Processar run, shown in the grid by ActGrelhaCampos_Erros.
    ''' </summary>
    Dim myErros As DataTable
    ''' <summary>
    ''' Third value returned by the journal lookup in Tb_Diario_Validating. It is written as TLan on
    ''' each header, so it only has a value once the journal has been validated.
    ''' </summary>
    Dim sTipoLan As String

    ''' <summary>
    ''' Set in BtGerar_Click: 0 selects yearly internal numbering per journal, and any other value
    ''' selects monthly numbering.
    ''' </summary>
    Dim iTipoNumero As Short

    Private Sub FrmBancos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centres the form in the screen's working area using integer division.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        ' Lets FrmBancos_KeyDown see Enter and Escape before the focused control does.
        Me.KeyPreview = True

        Limpar()
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state: empty inputs and lookup labels, a hidden grid and a
    ''' disabled Gerar button. The loaded tables and sTipoLan are left as they are and are replaced
    ''' by the next load or validation.
    ''' </summary>
    Public Sub Limpar()

        Tb_Diario.Text = ""
        Tb_Doc.Text = ""
        Tb_Conta.Text = ""
        Tb_Folder.Text = ""

        Lb_Diario.Text = ""
        Lb_Doc.Text = ""
        Lb_Conta.Text = ""

        Grid.Visible = False
        BtGerar.Enabled = False
        ' Focus goes back to the journal field, the first of the three inputs.
        Tb_Diario.Select()

    End Sub
    Private Sub FrmBancos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter acts as Tab and arms validation, so the Validating handler of the field being left
        ' runs its lookup.
        If e.KeyData = Keys.Enter Then
            ' Suppressing the key stops the focused control from also handling Enter.
            e.SuppressKeyPress = True
            System.Windows.Forms.SendKeys.Send("{TAB}")
            bValidar = True

        End If
        ' Escape moves back with Shift+Tab and disarms validation, so a field can be left
        ' backwards without being checked.
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            System.Windows.Forms.SendKeys.Send("+{TAB}")
            bValidar = False
        End If
    End Sub

    Private Sub Bt_Folder_Click(sender As Object, e As EventArgs) Handles Bt_Folder.Click

        ' All three inputs must hold text before a file can be chosen. Only emptiness is tested
        ' here; the lookups themselves are done by the Validating handlers.
        If Tb_Conta.Text = "" Or Tb_Diario.Text = "" Or Tb_Doc.Text = "" Then
            MsgBox("Confira os campos de input!", MsgBoxStyle.Critical, "Bancos CALVITOR")
            Exit Sub
        End If

        EscolheFolder()

    End Sub

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Resets the form through Limpar. BtGerar_Click also calls this handler after a run in which
    ''' no row was refused.
    ''' </summary>
    Private Sub btCancGerar_Click(sender As Object, e As EventArgs) Handles btCancGerar.Click

        myQueroSair = True
        Limpar()

    End Sub
    Private Sub FrmBancos_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        myQueroSair = True
        ' This handler always lets the close proceed.
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Asks for a workbook, loads it and fills the grid. Any exception from reading or checking is
    ''' shown in a message, and the path is cleared so the user can pick again.
    ''' </summary>
    Public Sub EscolheFolder()

        Dim sFile As String = OpenFile_Excel()

        Try

            ' OpenFile_Excel returns Nothing on cancel, and VB compares Nothing as equal to an
            ' empty string, so cancelling does nothing.
            If sFile <> "" Then
                Tb_Folder.Text = sFile

                AbrirExcel(sFile)

                ' A sheet holding only its header row gives zero rows, and the whole form is then
                ' reset through Limpar.
                If dtExcel.Rows.Count > 0 Then
                    CarregaGrelha()
                Else
                    MsgBox("Excel sem conteúdo!", MsgBoxStyle.Critical, "Bancos CALVITOR")
                    Limpar()
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Bancos CALVITOR")
            Tb_Folder.Text = ""
            Bt_Folder.Select()
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Shows a single-selection open dialog filtered to .xls* files and returns the chosen path, or
    ''' Nothing when the dialog is not confirmed.
    ''' </summary>
    Public Function OpenFile_Excel() As String

        Dim OpenFileDialog As OpenFileDialog = New OpenFileDialog
        With OpenFileDialog
            .AddExtension = True
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            ' With CheckFileExists off, a typed name of a missing file is still returned. The
            ' failure then surfaces when AbrirExcel tries to open it, inside EscolheFolder's Try.
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            OpenFile_Excel = OpenFileDialog.FileName
        Else
            OpenFile_Excel = Nothing
        End If


    End Function
    ''' <summary>
    ''' Reads the first worksheet's used range into dtExcel, taking its first row as column names.
    ''' An open failure propagates to EscolheFolder after the engine has been disposed in Finally.
    ''' </summary>
    Public Sub AbrirExcel(ByVal sFile As String)

        Dim excelEngine As ExcelEngine = New ExcelEngine
        Dim application As IApplication = excelEngine.Excel
        Dim workbook As IWorkbook
        Dim worksheet As IWorksheet

        Try
            'Open an existing workbook.
            workbook = application.Workbooks.Open(sFile)

            'access first worksheet from the workbook instance.
            worksheet = workbook.Worksheets(0)

            ' Column positions in dtExcel follow the used range, so PreencheExcel's fixed indexes
            ' assume the data starts in the sheet's first used column.
            dtExcel = worksheet.ExportDataTable(worksheet.UsedRange, ExcelExportDataTableOptions.ColumnNames)

            'Close the workbook.
            workbook.Close()
        Finally
            ' Lets the engine be disposed without raising an error for the unsaved workbook, also
            ' when the file could not be read.
            excelEngine.ThrowNotSavedOnDestroy = False

            excelEngine.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Opens the journal list. A chosen code is put into the field and Tab is sent with validation
    ''' armed, so the same lookup as for typed input fills the label and sTipoLan.
    ''' </summary>
    Private Sub Bt_Diario_Click(sender As Object, e As EventArgs) Handles Bt_Diario.Click

        Dim oListas As New cl_Listas
        Dim sCodigo As String

        sCodigo = oListas.Diarios()

        ' A cancelled list gives an empty or Nothing code, and neither compares greater than "",
        ' so only a real code is taken.
        If sCodigo > "" Then
            Tb_Diario.Text = sCodigo
            Tb_Diario.Select()
            bValidar = True
            ' SendKeys leaves the field through the normal focus path, so Tb_Diario_Validating
            ' runs with bValidar already True.
            System.Windows.Forms.SendKeys.Send("{TAB}")
        Else
            Tb_Diario.Select()
        End If

        oListas = Nothing

    End Sub
    ''' <summary>
    ''' Same pattern as Bt_Diario_Click, applied to the document type list.
    ''' </summary>
    Private Sub Bt_Doc_Click(sender As Object, e As EventArgs) Handles Bt_Doc.Click

        Dim oListas As New cl_Listas
        Dim sCodigo As String

        sCodigo = oListas.Documentos()

        If sCodigo > "" Then
            Tb_Doc.Text = sCodigo
            Tb_Doc.Select()
            bValidar = True
            System.Windows.Forms.SendKeys.Send("{TAB}")
        Else
            Tb_Doc.Select()
        End If

        oListas = Nothing

    End Sub
    ''' <summary>
    ''' Ctrl+L in the field opens the journal list.
    ''' </summary>
    Private Sub Tb_Diario_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Diario.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Diario_Click(sender, e)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Ctrl+L in the field opens the document type list.
    ''' </summary>
    Private Sub Tb_Doc_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Doc.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Doc_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the journal only while validation is armed. The returned list holds a found flag at
    ''' index 0 ("0" when missing), the description at 1 and the entry type at 2. A missing or empty
    ''' journal cancels the move, so focus stays in the field.
    ''' </summary>
    Private Sub Tb_Diario_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Diario.Validating
        If bValidar = False Then Exit Sub

        Dim Lista As List(Of String)

        If Trim(Tb_Diario.Text) > "" Then

            Dim oValidacoes As New Cl_Validacoes
            Lista = oValidacoes.Diario(Tb_Diario.Text)
            If Lista(0) = "0" Then
                e.Cancel = True
                MsgBox("O Diário indicado não existe!", MsgBoxStyle.Critical, "Bancos CALVITOR")
                Lb_Diario.Text = ""
            Else
                Lb_Diario.Text = Lista(1)
                sTipoLan = Lista(2)
                e.Cancel = False
            End If

        Else
            e.Cancel = True
            MsgBox("O Diário é obrigatório!", MsgBoxStyle.Critical, "Bancos CALVITOR")
        End If

        ' Disarmed after every check, so the next validation needs a new keypress, Enter or list
        ' pick.
        bValidar = False

    End Sub
    ''' <summary>
    ''' Same rules as the journal check, but only the description is kept from the lookup.
    ''' </summary>
    Private Sub Tb_Doc_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Doc.Validating
        If bValidar = False Then Exit Sub

        Dim Lista As List(Of String)

        If Trim(Tb_Doc.Text) > "" Then

            Dim oValidacoes As New Cl_Validacoes
            Lista = oValidacoes.Documento(Tb_Doc.Text)
            If Lista(0) = "0" Then
                e.Cancel = True
                MsgBox("O Documento indicado não existe!", MsgBoxStyle.Critical, "Bancos CALVITOR")
                Lb_Doc.Text = ""
            Else
                Lb_Doc.Text = Lista(1)
                e.Cancel = False
            End If

        Else
            e.Cancel = True
            MsgBox("O Documento é obrigatório!", MsgBoxStyle.Critical, "Bancos CALVITOR")
        End If

        bValidar = False

    End Sub
    ''' <summary>
    ''' Picks the bank account from the list. PreencheExcel copies this code into each row's
    ''' ContaBanco, so it has to be set before the file is loaded.
    ''' </summary>
    Private Sub Bt_Conta_Click(sender As Object, e As EventArgs) Handles Bt_Conta.Click

        Dim oListas As New cl_Listas
        Dim sCodigo As String

        sCodigo = oListas.Contas()

        If sCodigo > "" Then
            Tb_Conta.Text = sCodigo
            Tb_Conta.Select()
            bValidar = True
            System.Windows.Forms.SendKeys.Send("{TAB}")
        Else
            Tb_Conta.Select()
        End If

        oListas = Nothing

    End Sub
    ''' <summary>
    ''' Ctrl+L in the field opens the account list.
    ''' </summary>
    Private Sub Tb_Conta_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Conta.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Conta_Click(sender, e)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Validates the bank account the same way; only the found flag and the description are used.
    ''' </summary>
    Private Sub Tb_Conta_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Conta.Validating
        If bValidar = False Then Exit Sub

        Dim Lista As List(Of String)

        If Trim(Tb_Conta.Text) > "" Then

            Dim oValidacoes As New Cl_Validacoes
            Lista = oValidacoes.Conta(Tb_Conta.Text)
            If Lista(0) = "0" Then
                e.Cancel = True
                MsgBox("A Conta indicada não existe!", MsgBoxStyle.Critical, "Bancos CALVITOR")
                Lb_Conta.Text = ""
            Else
                Lb_Conta.Text = Lista(1)
                e.Cancel = False
            End If

        Else
            e.Cancel = True
            MsgBox("A Conta Banco é obrigatória!", MsgBoxStyle.Critical, "Bancos CALVITOR")
        End If

        bValidar = False

    End Sub
    ''' <summary>
    ''' The order matters. CriaExcel gives an empty table and PreencheExcel fills it from dtExcel.
    ''' ActGrelha then sets read-only options, and ActGrelhaCampos binds the table and configures
    ''' columns by name, which requires those columns to exist.
    ''' </summary>
    Public Sub CarregaGrelha()
        Grid.Visible = True
        CriaExcel()
        PreencheExcel()
        ActGrelha(False, False, False)
        ActGrelhaCampos()
    End Sub
    ''' <summary>
    ''' Schema of the grid source. Every column except Valor and Erro is text, so dates and account
    ''' codes keep the form in which they were read from the sheet.
    ''' </summary>
    Public Sub CriaExcel()
        myExcel = New DataTable
        myExcel.Columns.Add("Data", GetType(String))
        myExcel.Columns.Add("NoDoc", GetType(String))
        myExcel.Columns.Add("Conta", GetType(String))
        myExcel.Columns.Add("ContaBanco", GetType(String))
        myExcel.Columns.Add("Descr", GetType(String))
        myExcel.Columns.Add("Valor", GetType(Decimal))
        myExcel.Columns.Add("Msg", GetType(String))
        myExcel.Columns.Add("Erro", GetType(Int16))
    End Sub
    ''' <summary>
    ''' Applies the visual style and row options and sets whether records may be added, removed or
    ''' edited. Both callers pass False for all three.
    ''' </summary>
    Public Sub ActGrelha(bPodeAdicionar As Boolean, bPodeApagar As Boolean, bPodeEditar As Boolean)

        With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful
            .EnableAutoSize = True

            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20

            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor

            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar

            .TopLevelGroupOptions.ShowCaption = False

            .BorderStyle = BorderStyle.None

        End With

    End Sub
    Public Sub ActGrelhaCampos()

        With Grid

            ' Clearing the source first drops the previous binding, which may be the error table,
            ' before myExcel is bound.
            .DataSource = Nothing
            .DataSource = myExcel

            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Drawing.Color.BlueViolet

            .TopLevelGroupOptions.ShowCaption = False

            Dim formatoErro As New GridConditionalFormatDescriptor
            formatoErro.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(Drawing.Color.Red)
            formatoErro.Appearance.AnyRecordFieldCell.TextColor = Drawing.Color.White
            ' Rows flagged by PreencheExcel with Erro = 1 are drawn in white on red.
            formatoErro.Expression = "[Erro] =1"
            .TableDescriptor.ConditionalFormats.Add(formatoErro)

            .TableDescriptor.Columns("Data").Width = 80
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            .TableDescriptor.Columns("Data").ReadOnly = True

            .TableDescriptor.Columns("NoDoc").Width = 100
            .TableDescriptor.Columns("NoDoc").HeaderText = "No Doc."
            .TableDescriptor.Columns("NoDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NoDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NoDoc").ReadOnly = True

            .TableDescriptor.Columns("Conta").Width = 105
            .TableDescriptor.Columns("Conta").HeaderText = "Conta"
            .TableDescriptor.Columns("Conta").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Conta").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Conta").Appearance.AnyRecordFieldCell.MaxLength = 19
            .TableDescriptor.Columns("Conta").ReadOnly = True

            .TableDescriptor.Columns("ContaBanco").Width = 105
            .TableDescriptor.Columns("ContaBanco").HeaderText = "Conta Banco"
            .TableDescriptor.Columns("ContaBanco").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("ContaBanco").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("ContaBanco").Appearance.AnyRecordFieldCell.MaxLength = 19

            ' ContaBanco stays in the table for Processar but is hidden, since every row carries
            ' the same bank account from the form.
            .TableDescriptor.VisibleColumns.Remove("ContaBanco")

            .TableDescriptor.Columns("Descr").Width = 305
            .TableDescriptor.Columns("Descr").HeaderText = "Descritivo"
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Descr").ReadOnly = True

            .TableDescriptor.Columns("Valor").Width = 80
            .TableDescriptor.Columns("Valor").HeaderText = "Montante"
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Three-section format in which the spaces are literal characters between digit
            ' placeholders. The empty second section makes negatives use the first pattern, and
            ' the third section shows zero as a single blank.
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"
            .TableDescriptor.Columns("Valor").ReadOnly = True

            .TableDescriptor.Columns("Msg").Width = 200
            .TableDescriptor.Columns("Msg").HeaderText = "Msg"
            .TableDescriptor.Columns("Msg").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Msg").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Msg").ReadOnly = True

            .TableDescriptor.Columns("Erro").Width = 40
            .TableDescriptor.Columns("Erro").HeaderText = "Erro"
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' Erro is hidden because the red row colour already shows it, while Processar still
            ' reads it from each record.
            .TableDescriptor.VisibleColumns.Remove("Erro")

        End With

    End Sub
    ''' <summary>
    ''' Copies each sheet row with a non-empty first cell into myExcel and records which fields
    ''' failed. A failing row is still added, with Erro = 1 and Msg listing the failed fields; for
    ''' example, a bad date and a blank amount give "Data;Valor". Rows with an empty first cell are
    ''' skipped entirely, and bTemErros and bGerar are recomputed from scratch on each call.
    ''' </summary>
    Public Sub PreencheExcel()

        Dim dr As DataRow
        Dim sRet As String = String.Empty
        Dim bErr As Boolean
        Dim bCampoCerto As Boolean
        Dim bNumeroValido As Boolean
        Dim dtTemp As DataTable
        bTemErros = False
        bGerar = False

        For Each row As DataRow In dtExcel.Rows
            dr = myExcel.NewRow()
            sRet = ""
            bErr = False

            If IsDBNull(row.Item(0)) = False Then

                Dim sData As String = ""

                'DATA
                If IsDBNull(row.Item(0)) = False Then
                    bCampoCerto = True
                    ' Format check first (digits plus exactly two '-' or two '/'), then IsDate
                    ' confirms that the text reads as a real date.
                    TestaCampoData(row.Item(0), bCampoCerto)
                    If bCampoCerto = True Then
                        If IsDate(row.Item(0)) Then
                        Else
                            bErr = True
                            sRet &= "Data;"
                        End If
                    Else
                        bErr = True
                        sRet &= "Data;"
                    End If
                Else
                    bErr = True
                    sRet &= "Data;"
                End If
                ' The original cell is kept even when it is invalid, so the user sees exactly what
                ' was read.
                dr("Data") = row.Item(0)

                'No Documento
                If IsDBNull(row.Item(5)) = False Then
                    ' A document number made only of spaces counts as missing.
                    If Trim(row.Item(5)) > "" Then
                        dr("NoDoc") = row.Item(5)
                    Else
                        bErr = True
                        dr("NoDoc") = row.Item(5)
                        sRet &= "NoDoc;"
                    End If
                Else
                    bErr = True
                    dr("NoDoc") = row.Item(5)
                    sRet &= "NoDoc;"
                End If


                'Conta
                dtTemp = oRecPag.LerConta(row.Item(4))
                ' The account counts as valid when LerConta returns at least one row; the code is
                ' stored either way.
                If dtTemp.Rows.Count > 0 Then
                    dr("Conta") = row.Item(4)
                Else
                    bErr = True
                    dr("Conta") = row.Item(4)
                    sRet &= "Conta;"
                End If

                ' Each row gets the bank account from the form, which becomes the second movement
                ' line in Processar.
                dr("ContaBanco") = Tb_Conta.Text

                'Descritivo
                dr("Descr") = row.Item(2)

                'Montante
                If IsDBNull(row.Item(3)) = False Then
                    ' Passing True allows a minus sign, since bank lines can be negative. An empty
                    ' amount passes this character check.
                    bNumeroValido = VerificaNumero(row.Item(3), True)

                    If bNumeroValido = False Then
                        bErr = True
                        sRet &= "Valor;"
                        dr("Valor") = 0
                    Else
                        ' The cell is passed to VerificaNumero by reference, so it comes back
                        ' trimmed and with dots. Here the dots are turned into commas before
                        ' TransformaEmDouble; for example, "-12,50" is checked as "-12.50" and
                        ' converted from "-12,50".
                        row.Item(3) = Replace(row.Item(3), ".", ",")
                        dr("Valor") = TransformaEmDouble(row.Item(3))
                    End If
                Else
                    bErr = True
                    sRet &= "Valor;"
                    dr("Valor") = 0
                End If
                '-------------------------------------------------------

                If bErr = True Then
                    ' Drops the trailing ';' left by the last failed field.
                    sRet = Mid(sRet, 1, Len(sRet) - 1)
                    dr("Erro") = 1
                    dr("Msg") = sRet
                    bTemErros = True
                Else
                    dr("Erro") = 0
                    dr("Msg") = ""
                    bGerar = True
                End If

                myExcel.Rows.Add(dr)

            End If
        Next

        ' Gerar is enabled when any row passed, even if others failed; Limpar disables it otherwise.
        If bGerar = True Then
            BtGerar.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Format gate for the date cell. Each character must be a digit (codes 48 to 57), '-' (45) or
    ''' '/' (47), and the text must hold exactly two hyphens or exactly two slashes. "12/03/2024"
    ''' passes, while "12-03", "12.03.2024" and an empty value fail; whether the parts form a real
    ''' date is left to IsDate in PreencheExcel.
    ''' </summary>
    Public Sub TestaCampoData(ByRef sTp As String, ByRef bCampoCerto As Boolean)

        Dim i As Short
        Dim sTemp As String
        Dim nBarras As Short
        Dim nHifens As Short

        If sTp = "" Then
            bCampoCerto = False
            Exit Sub
        Else
            sTemp = sTp
            For i = 1 To Len(sTemp)
                If (Asc(Mid(sTemp, i, 1)) >= 48 And Asc(Mid(sTemp, i, 1)) <= 57) Or Asc(Mid(sTemp, i, 1)) = 45 Or Asc(Mid(sTemp, i, 1)) = 47 Then

                    If Mid(sTemp, i, 1) = "-" Then
                        nHifens += 1
                    End If
                    If Mid(sTemp, i, 1) = "/" Then
                        nBarras += 1
                    End If

                Else
                    bCampoCerto = False
                    Exit Sub
                End If
            Next

            ' Mixed separators pass as long as one kind appears exactly twice; for example,
            ' "1-2-3/4" has two hyphens.
            If nHifens = 2 Or nBarras = 2 Then
                bCampoCerto = True

            Else
                bCampoCerto = False

            End If

        End If

    End Sub
    ''' <summary>
    ''' Character check for amounts. It trims the text and turns commas into dots, writing the
    ''' result back through ByRef, then accepts only digits and '.', plus '-' when bSinal is True.
    ''' Neither the position nor the count of '.' and '-' is checked, and an empty string returns
    ''' True.
    ''' </summary>
    Public Function VerificaNumero(ByRef sTemp As String, ByVal bSinal As Boolean) As Boolean

        Dim i As Short
        Dim bRet As Boolean = True

        sTemp = Trim(sTemp)

        sTemp = Replace(sTemp, ",", ".")

        For i = 1 To Len(sTemp)
            If bSinal = False Then

                If (Mid(sTemp, i, 1) >= "0" And Mid(sTemp, i, 1) <= "9") Or (Mid(sTemp, i, 1) = ".") Then
                Else
                    bRet = False
                    Exit For
                End If
            Else
                If (Mid(sTemp, i, 1) >= "0" And Mid(sTemp, i, 1) <= "9") Or (Mid(sTemp, i, 1) = ".") Or (Mid(sTemp, i, 1) = "-") Then
                Else
                    bRet = False
                    Exit For
                End If
            End If
        Next

        VerificaNumero = bRet

    End Function

    ''' <summary>
    ''' Asks for confirmation when some rows have errors (default answer No), reads the journal
    ''' numbering mode and then runs Processar. Only a run with no refusals resets the form through
    ''' btCancGerar_Click, so after refusals the error list stays visible.
    ''' </summary>
    Private Sub BtGerar_Click(sender As Object, e As EventArgs) Handles BtGerar.Click

        Dim bTudoOK As Boolean = True
        Dim sPerg As String

        sPerg = "Existem movimentos com erro!" & vbCrLf &
                "Pretende continuar?"

        If bTemErros Then
            If MsgBox(sPerg, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question, "Bancos CALVITOR") = vbNo Then Exit Sub
        End If

        'SELECCIONAR O TIPO DE NUMERO DO DIARIO
        Dim dt As DataTable
        dt = oRecPag.LerTipoNumero()
        If dt.Rows.Count > 0 Then
            ' Valor in the first returned row gives the numbering mode; no row means yearly
            ' numbering.
            iTipoNumero = dt.Rows(0).Item("Valor")
        Else
            iTipoNumero = 0
        End If

        Processar(bTudoOK)
        If bTudoOK = True Then
            btCancGerar_Click(sender, e)
        End If

    End Sub
    ''' <summary>
    ''' Posts each clean grid record. Rows with Erro = 0 and a date are rechecked by TestesFinais,
    ''' then each gets a register number, two movement lines, a header with the journal's next
    ''' internal number, and additions to the month's debit and credit totals. Refused rows go to
    ''' myErros, and because each write happens as soon as its row is built, rows posted before a
    ''' refusal stay written. bTudoOk reports whether no row was refused.
    ''' </summary>
    Public Sub Processar(ByRef bTudoOk As Boolean)

        Dim i As Short
        Dim r As Record
        Dim sErr As String = String.Empty
        Dim bErro As Boolean = False
        Dim dtMov As DataTable
        Dim nMov As Short
        Dim dtTemp As DataTable
        Dim nReg As Long
        Dim nValPre As Decimal
        Dim nMes As Short
        Dim sDesc As String = String.Empty
        Dim sNoDoc As String = String.Empty
        Dim nNInt As Long
        Dim ContaD As String = String.Empty
        Dim ContaC As String = String.Empty
        Dim sCmp As String
        Dim bRecusa As Boolean = False

        Dim dtNInt As DataTable

        ' Walks the grid records rather than the myExcel rows, so the order follows the grid. An
        ' empty grid gives -1 and the loop does not run.
        Dim nCount As Short = Grid.Table.Records.Count - 1

        CriaTabelaErros()

        ' The register number is read once and incremented locally for each posted row; a returned
        ' N of 40 gives 41 for the first posted row, 42 for the next, and so on.
        dtTemp = oRecPag.LerProximoNReg()
        If dtTemp.Rows.Count > 0 Then
            nReg = dtTemp.Rows(0).Item("N")

        Else
            nReg = 0

        End If

        bErro = False

        For i = 0 To nCount
            sErr = ""

            r = Grid.Table.Records(i)

            If IsDBNull(r.GetValue("Erro")) = False Then
                ' Rows flagged in PreencheExcel are skipped here and do not appear in myErros.
                If r.GetValue("Erro") = 0 And r.GetValue("Data").ToString > "" Then
                    '#######################################################################
                    '#######################################################################

                    TestesFinais(bRecusa, r.GetValue("Conta").ToString, r.GetValue("ContaBanco").ToString, Mid(r.GetValue("NoDoc").ToString, 1, 20), sErr)

                    ' TestesFinais sets bRecusa to True when any check fails, so False here means the
                    ' row can be posted.
                    If bRecusa = False Then

                        'CRIAR LANÇAMENTO
                        nReg = nReg + 1
                        '-----------------

                        For nMov = 1 To 2

                            ' Each movement line gets its own table from LerMovimento(-1) with
                            ' exactly one new row, so each GravaMovimento call writes just that
                            ' line.
                            dtMov = oRecPag.LerMovimento(-1)
                            Dim drMov As DataRow = dtMov.NewRow()

                            drMov("Via") = 0
                            drMov("NReg") = nReg
                            drMov("NLin") = nMov

                            drMov("Cntb") = "G"

                            If nMov = 1 Then
                                drMov("CConta") = r.GetValue("Conta").ToString

                            Else
                                drMov("CConta") = r.GetValue("ContaBanco").ToString
                            End If

                            drMov("Nmes") = DateAndTime.Month(CDate(r.GetValue("Data").ToString))
                            drMov("Data") = r.GetValue("Data").ToString

                            drMov("EDeRIC") = 0
                            drMov("TDoc") = Me.Tb_Doc.Text

                            drMov("NDoc") = Mid(r.GetValue("NoDoc").ToString, 1, 20)
                            drMov("DatD") = r.GetValue("Data").ToString

                            If r.GetValue("Valor") < 0 Then
                                If nMov = 1 Then
                                    drMov("D_C") = "D"
                                    ContaD = r.GetValue("Conta").ToString
                                Else
                                    drMov("D_C") = "C"
                                    ContaC = r.GetValue("ContaBanco").ToString
                                End If

                            Else

                                If nMov = 1 Then
                                    drMov("D_C") = "C"
                                    ContaC = r.GetValue("Conta").ToString
                                Else
                                    drMov("D_C") = "D"
                                    ContaD = r.GetValue("ContaBanco").ToString
                                End If
                            End If

                            ' Amounts are stored without sign; the side is carried by D_C and by
                            ' the ValM_D/ValM_C split.
                            drMov("ValM") = Math.Abs(r.GetValue("Valor"))
                            drMov("Moe") = "e"
                            drMov("Val") = Math.Abs(r.GetValue("Valor"))
                            drMov("TemCC") = 0
                            drMov("COpGrav") = "Externo"
                            drMov("DatGrav") = Now
                            drMov("CIFis") = ""
                            drMov("IvaRg") = ""
                            drMov("EFis") = "C"
                            drMov("TxIva") = 0
                            drMov("ValIvaM") = 0
                            drMov("ValIva") = 0
                            drMov("ValIncM") = 0
                            drMov("ValInc") = 0
                            drMov("CContaInc") = ""
                            drMov("DEIL") = ""
                            drMov("IncIR") = 0
                            drMov("AnoR") = 0
                            drMov("IncIS") = 0
                            drMov("LiqIS") = 0
                            drMov("ComIS") = 0
                            drMov("LocIS") = ""
                            drMov("TACP") = ""
                            drMov("TMRG") = 0
                            drMov("CMRG") = 0
                            drMov("NPRg") = ""
                            drMov("NMesRec") = 99
                            drMov("GUID") = ""
                            ' Day and month without padding; for example, the 5th of March gives
                            ' "5/3".
                            drMov("OBS") = CStr(DateAndTime.Day(r.GetValue("Data").ToString)) & "/" & CStr(Month(r.GetValue("Data").ToString))
                            drMov("RiCDRCntb") = ""
                            drMov("RiCDRCConta") = ""
                            drMov("RiCDRTDOC") = 0
                            drMov("RiCDRNDOC") = ""
                            drMov("AnoMesDocRg") = ""
                            drMov("ValIvaNDedM") = 0
                            drMov("ValIvaNDed") = 0
                            drMov("TemIvaNDedInc") = 0

                            ' Mirrors the D_C choice above: the debit line carries the amount in
                            ' ValM_D and the credit line in ValM_C.
                            If r.GetValue("Valor") < 0 Then
                                If nMov = 1 Then
                                    drMov("ValM_C") = 0
                                    drMov("ValM_D") = Math.Abs(r.GetValue("Valor"))
                                Else
                                    drMov("ValM_C") = Math.Abs(r.GetValue("Valor"))
                                    drMov("ValM_D") = 0
                                End If
                            Else

                                If nMov = 1 Then
                                    drMov("ValM_C") = Math.Abs(r.GetValue("Valor"))
                                    drMov("ValM_D") = 0
                                Else
                                    drMov("ValM_C") = 0
                                    drMov("ValM_D") = Math.Abs(r.GetValue("Valor"))
                                End If
                            End If
                            drMov("CPais") = ""

                            dtMov.Rows.Add(drMov)

                            Call oRecPag.GravaMovimento(dtMov)

                        Next

                        'CABECALHO
                        '#############
                        nValPre = Math.Abs(r.GetValue("Valor"))
                        ' The month of the date selects both the monthly numbering and the Deb/Cre
                        ' total columns.
                        nMes = DateAndTime.Month(CDate(r.GetValue("Data").ToString))
                        sDesc = r.GetValue("Descr").ToString
                        sNoDoc = r.GetValue("NoDoc").ToString

                        ' Yearly mode reads the journal's last number, and monthly mode reads the
                        ' last number for that month.
                        If iTipoNumero = 0 Then
                            dtNInt = oRecPag.LerProximoNDiarAnual(Me.Tb_Diario.Text)
                        Else
                            dtNInt = oRecPag.LerProximoNDiarMensal(Me.Tb_Diario.Text, nMes)
                        End If


                        ' With no previous number the count starts at 1 in yearly mode, or at
                        ' month * 100000 + 1 in monthly mode (March gives 300001). Otherwise the
                        ' last N plus 1 is used.
                        If dtNInt.Rows.Count > 0 Then
                            If dtNInt.Rows(0).Item("N") = 0 Then
                                If iTipoNumero = 0 Then
                                    nNInt = 1
                                Else
                                    nNInt = nMes * 100000 + 1
                                End If

                            Else
                                nNInt = dtNInt.Rows(0).Item("N") + 1
                            End If
                        Else
                            If iTipoNumero = 0 Then
                                nNInt = 1
                            Else
                                nNInt = nMes * 100000 + 1
                            End If
                        End If

                        ' Header table from LerCab(-1): one row per posted document, carrying the
                        ' same NReg as its two movement lines.
                        dtMov = oRecPag.LerCab(-1)
                        Dim dr As DataRow = dtMov.NewRow()

                        dr("NReg") = nReg
                        dr("DR") = Me.Tb_Diario.Text
                        dr("NInt") = nNInt

                        dr("Cntb") = "G"
                        dr("NMes") = nMes
                        dr("Data") = r.GetValue("Data").ToString
                        dr("TLan") = sTipoLan
                        ' The description is cut to 100 characters and the document number to 20,
                        ' the same length used on the movement lines and in the duplicate check.
                        dr("Descr") = Mid(sDesc, 1, 100)
                        dr("EDeRic") = 0
                        ' Debit and credit totals are equal because the entry is balanced by its
                        ' two lines.
                        dr("Cntb_D") = nValPre
                        dr("Cntb_C") = nValPre
                        dr("Anali_D") = 0
                        dr("Anali_C") = 0
                        dr("TDoc1") = Me.Tb_Doc.Text
                        dr("NDoc1") = Mid(sNoDoc, 1, 20)
                        dr("DatCria") = Now
                        dr("COpCria") = "Externo"
                        dr("GID") = ""
                        dr("DBTS") = Now
                        dr("DatD1") = r.GetValue("Data").ToString
                        dr("Anul") = 0
                        dtMov.Rows.Add(dr)

                        Call oRecPag.GravaCab(dtMov)

                        'UPDATE DO SALDO DEB MES DO DIA
                        sCmp = "Deb" & nMes

                        ' Adds the amount to the debited account's column for the month, e.g.
                        ' "Deb3" for March. An account with no totals row is left unchanged.
                        dtTemp = oRecPag.LerAcConta(ContaD)
                        If dtTemp.Rows.Count > 0 Then
                            dtTemp.Rows(0).Item(sCmp) = TransformaEmDouble(dtTemp.Rows(0).Item(sCmp)) + nValPre
                            dtTemp.Rows(0).Item("DBTS") = Now
                            Call oRecPag.GravaAc(dtTemp, ContaD)
                        End If
                        '-------------------------------------------------

                        'UPDATE DO SALDO CRE MES DO DIA
                        sCmp = "Cre" & nMes

                        ' Same update for the credited account, using its "Cre" column for the
                        ' month.
                        dtTemp = oRecPag.LerAcConta(ContaC)
                        If dtTemp.Rows.Count > 0 Then
                            dtTemp.Rows(0).Item(sCmp) = TransformaEmDouble(dtTemp.Rows(0).Item(sCmp)) + nValPre
                            dtTemp.Rows(0).Item("DBTS") = Now
                            Call oRecPag.GravaAc(dtTemp, ContaC)
                        End If
                        '----------------------------------------------------------------

                        '#############

                    Else

                        ' sErr always ends with ";" when bRecusa is True, so dropping the last
                        ' character is safe here.
                        Dim dr As DataRow = myErros.NewRow()
                        sErr = Mid(sErr, 1, Len(sErr) - 1)
                        ' The document number identifies the refused row in the error list.
                        dr("ID") = r.GetValue("NoDoc").ToString
                        dr("Obs") = sErr

                        myErros.Rows.Add(dr)
                        bErro = True

                    End If

                    '#######################################################################
                    '#######################################################################
                End If
            End If
        Next

        ' Any refusal swaps the grid to the error table and disables Gerar, so the same loaded
        ' rows cannot be posted a second time. With no refusals the caller resets the form.
        If bErro Then
            Grid.Visible = False
            MsgBox("Verifique as anomalias!" + vbCrLf + "Os movimentos assinalados não foram importados.", MsgBoxStyle.Information, "Bancos CALVITOR")
            ActGrelha(False, False, False)
            ActGrelhaCampos_Erros(myErros)
            Grid.Visible = True
            BtGerar.Enabled = False
            bTudoOk = False
        Else
            MsgBox("Importação concluída com sucesso.", MsgBoxStyle.Information, "Bancos CALVITOR")
            bTudoOk = True
        End If
    End Sub

    ''' <summary>
    ''' Fresh error table for each Processar run: ID holds the document number and Obs the joined
    ''' messages.
    ''' </summary>
    Public Sub CriaTabelaErros()
        myErros = New DataTable
        myErros.Columns.Add("ID", GetType(String))
        myErros.Columns.Add("Obs", GetType(String))

    End Sub

    ''' <summary>
    ''' Typing arms validation for the field's next Validating event; the two handlers below do the
    ''' same for the other inputs.
    ''' </summary>
    Private Sub Tb_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Tb_Conta.KeyPress
        bValidar = True
    End Sub

    Private Sub Tb_Diario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Tb_Diario.KeyPress
        bValidar = True
    End Sub

    Private Sub Tb_Doc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Tb_Doc.KeyPress
        bValidar = True
    End Sub
    ''' <summary>
    ''' Final checks before posting: both accounts must be found by LerContaTrans, and the journal,
    ''' document type and number must not already have a header. All three checks run, so messages
    ''' accumulate, each ending in ';'. bRecusa is reset to False on entry and set to True by any
    ''' failure.
    ''' </summary>
    Public Sub TestesFinais(ByRef bRecusa As Boolean, ByVal sContaD As String, ByVal sContaC As String, ByVal sNoDoc As String, ByRef sErro As String)

        bRecusa = False

        Dim dt As DataTable = oRecPag.LerContaTrans(sContaD)
        If dt.Rows.Count = 0 Then
            bRecusa = True
            sErro += "Conta não existente;"
        End If

        dt = oRecPag.LerContaTrans(sContaC)
        If dt.Rows.Count = 0 Then
            bRecusa = True
            sErro += "Conta Banco não existente;"
        End If

        ' Uses the number truncated to 20 characters by the caller, the same length that Processar
        ' writes to NDoc1.
        dt = oRecPag.LerExisteCab(Me.Tb_Diario.Text, Me.Tb_Doc.Text, sNoDoc)
        If dt.Rows.Count > 0 Then
            bRecusa = True
            sErro += "Documento já importado;"
        End If

    End Sub

    ''' <summary>
    ''' Binds the given error table and shows its two columns as read-only; Processar passes the
    ''' form's own myErros.
    ''' </summary>
    Public Sub ActGrelhaCampos_Erros(myErros As DataTable)

        With Grid

            .DataSource = Nothing
            .DataSource = myErros

            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Drawing.Color.BlueViolet

            .TopLevelGroupOptions.ShowCaption = False

            ' No new-record row is shown, since the list is only for reading.
            .TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False

            .TableDescriptor.Columns("ID").Width = 170
            .TableDescriptor.Columns("ID").HeaderText = "ID"
            .TableDescriptor.Columns("ID").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("ID").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("ID").ReadOnly = True

            .TableDescriptor.Columns("Obs").Width = 700
            .TableDescriptor.Columns("Obs").HeaderText = "Mensagem"
            .TableDescriptor.Columns("Obs").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Obs").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Obs").ReadOnly = True

        End With

    End Sub


End Class
