Imports Syncfusion.Windows.Forms.Grid.Grouping

''' <summary>
''' A pick list (Código, Descrição). Double-clicking a row sets inCodigo and closes the form.
''' </summary>
Public Class FrmLista

    ''' <summary>
    ''' Stays "" when the form closes any way other than a double-click on a row, which is how a
    ''' caller tells "no choice" from a choice.
    ''' </summary>
    Public inCodigo As String = ""
    ''' <summary>
    ''' Load binds this table and then sets the widths of the columns named "Código" and
    ''' "Descrição". So assign it before the form is shown, and it needs both columns.
    ''' </summary>
    Public DtLista As DataTable

    Private Sub FrmLista_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centres on the working area, which leaves out the taskbar, using integer division: for a
        ' 1040-high area and a 400-high form, Top is 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.Icon = FrmMain.Icon

        With Me.Grid
            .TableDescriptor.AllowEdit = False
            .TableDescriptor.AllowNew = False
            .TableDescriptor.AllowRemove = False
            .DataSource = DtLista
            .TableDescriptor.Columns("Código").Width = 80
            .TableDescriptor.Columns("Descrição").Width = 380
        End With
    End Sub

    Private Sub Bt_Sair_Click(sender As Object, e As EventArgs) Handles Bt_Sair.Click
        Me.Close()
    End Sub

    Private Sub Grid_TableControlCurrentCellControlDoubleClick(sender As Object, e As GridTableControlControlEventArgs) Handles Grid.TableControlCurrentCellControlDoubleClick
        inCodigo = e.TableControl.Table.CurrentRecord.GetValue("Código").ToString
        Me.Close()
    End Sub

End Class
