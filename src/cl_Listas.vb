''' <summary>
''' Pick lists: each shows its list and returns the Código of the row double-clicked, or "" when
''' the list is closed without a choice.
''' </summary>
Public Class cl_Listas

    Public Function Diarios() As String
        Return Escolhe("Diários", New Cl_RecPag().ListaDiarios())
    End Function

    Public Function Documentos() As String
        Return Escolhe("Tipos de Documento", New Cl_RecPag().ListaDocumentos())
    End Function

    Public Function Contas() As String
        Return Escolhe("Contas", New Cl_RecPag().ListaContas())
    End Function

    Private Function Escolhe(ByVal sTitulo As String, ByVal dt As DataTable) As String
        Dim anterior As Form = Form.ActiveForm
        Using frm As New FrmLista
            frm.Text = sTitulo
            frm.DtLista = dt
            frm.ShowDialog()
            ' Under Mono the caller is active again only once the window manager says so; the
            ' Tab that the caller then sends needs it.
            Dim relogio As Stopwatch = Stopwatch.StartNew()
            Do While Form.ActiveForm IsNot anterior AndAlso relogio.ElapsedMilliseconds < 1000
                Application.DoEvents()
            Loop
            Return frm.inCodigo
        End Using
    End Function

End Class
