''' <summary>
''' Looks up a journal, document or account code through Cl_RecPag and packs the first matching row
''' into a list of strings. The first item is a status code equal to how many values follow it, and
''' it is "0" when no row was found.
''' </summary>
Public Class Cl_Validacoes

    Public Function Diario(ByVal sDiario As String) As List(Of String)
        Dim resultado As New List(Of String)
        Dim dt As DataTable
        Dim Cl As New Cl_RecPag

        dt = Cl.LerDiario(sDiario)
        ' Only the first row is read. A hit therefore gives the list ["2", Descrição, Tlan].
        If dt.Rows.Count > 0 Then
            resultado.Add("2")
            resultado.Add(dt.Rows(0)("Descrição"))
            resultado.Add(dt.Rows(0)("Tlan"))
        Else
            resultado.Add("0")
        End If

        Cl = Nothing

        Return resultado
    End Function

    Public Function Documento(ByVal sDoc As String) As List(Of String)
        Dim resultado As New List(Of String)
        Dim dt As DataTable
        Dim Cl As New Cl_RecPag

        dt = Cl.LerDocumento(sDoc)
        If dt.Rows.Count > 0 Then
            ' The code here is "1" because only Descrição follows, unlike Diario's "2".
            resultado.Add("1")
            resultado.Add(dt.Rows(0)("Descrição"))
        Else
            resultado.Add("0")
        End If

        Cl = Nothing

        Return resultado
    End Function

    Public Function Conta(ByVal sConta As String) As List(Of String)
        Dim resultado As New List(Of String)
        Dim dt As DataTable
        Dim Cl As New Cl_RecPag

        dt = Cl.LerConta(sConta)
        If dt.Rows.Count > 0 Then
            resultado.Add("1")
            resultado.Add(dt.Rows(0)("Descrição"))
        Else
            resultado.Add("0")
        End If

        Cl = Nothing

        Return resultado
    End Function

End Class
