Imports Geral
''' <summary>
''' Reads the company's parameters from ParEmp; each table's column "Valor" holds the value.
''' </summary>
Public Class Cl_Dados

    ''' <summary>
    ''' Returns the Valor column of the ParEmp rows whose CPar is 'NomeEmpresa'. The table can have
    ''' no rows, so check Rows.Count before reading row 0.
    ''' </summary>
    Public Function LerNomeEmpresa() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Valor "
        sSql = sSql & " FROM ParEmp where CPar='NomeEmpresa' "
        Dim ObjDados As New AcessoDados
        ' This needs mySession, which FrmMain's Load creates.
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    ''' <summary>
    ''' Same query shape as LerNomeEmpresa, for CPar 'AnoProc'.
    ''' </summary>
    Public Function LerAnoProc() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Valor "
        sSql = sSql & " FROM ParEmp where CPar='AnoProc' "
        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

End Class
