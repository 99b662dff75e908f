' Stand-in for Syncfusion.XlsIO (a paid, licensed package): opens a workbook and exports a sheet's
' used range, handing the reading of .xls and .xlsx files to ExcelDataReader.
Imports System.IO
Imports ExcelDataReader

Namespace Syncfusion.XlsIO

    Public Enum ExcelExportDataTableOptions
        ColumnNames
    End Enum

    Public Interface IApplication
        ReadOnly Property Workbooks As Workbooks
    End Interface

    Public Interface IWorkbook
        ReadOnly Property Worksheets As IList(Of IWorksheet)
        Sub Close()
    End Interface

    Public Interface IWorksheet
        ReadOnly Property UsedRange As IRange
        Function ExportDataTable(ByVal range As IRange, ByVal options As ExcelExportDataTableOptions) As DataTable
    End Interface

    ''' <summary>
    ''' The cells from the first used row and column to the last, as the sheet shows them.
    ''' </summary>
    Public Interface IRange
        ReadOnly Property Cells As Object(,)
    End Interface

    Public Class ExcelEngine
        Implements IDisposable, IApplication
        ''' <summary>
        ''' ThrowNotSavedOnDestroy is stored but never read in this stub; in Syncfusion it decides
        ''' whether disposing the engine with unsaved workbooks throws.
        ''' </summary>
        Public Property ThrowNotSavedOnDestroy As Boolean

        Public ReadOnly Property Excel As IApplication
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Workbooks As New Workbooks Implements IApplication.Workbooks

        ''' <summary>
        ''' Dispose does nothing in this stub, while Syncfusion's ExcelEngine releases the engine
        ''' and the workbooks it opened.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal sFicheiro As String) As IWorkbook
            Dim folhas As New List(Of IWorksheet)
            Using fluxo As FileStream = File.OpenRead(sFicheiro)
                Using leitor As IExcelDataReader = ExcelReaderFactory.CreateReader(fluxo)
                    Do
                        Dim linhas As New List(Of Object())
                        Do While leitor.Read()
                            Dim linha(leitor.FieldCount - 1) As Object
                            For i As Integer = 0 To leitor.FieldCount - 1
                                linha(i) = Texto(leitor.GetValue(i))
                            Next
                            linhas.Add(linha)
                        Loop
                        folhas.Add(New Worksheet(linhas))
                    Loop While leitor.NextResult()
                End Using
            End Using
            Return New Workbook(folhas)
        End Function

        ''' <summary>
        ''' A date as dd-MM-yyyy text, a blank text as empty; text and numbers as they are.
        ''' </summary>
        Private Shared Function Texto(ByVal valor As Object) As Object
            If TypeOf valor Is DateTime Then Return CType(valor, DateTime).ToString("dd-MM-yyyy")
            If valor Is Nothing OrElse (TypeOf valor Is String AndAlso CStr(valor) = "") Then Return DBNull.Value
            Return valor
        End Function
    End Class

    Friend Class Workbook
        Implements IWorkbook
        Public ReadOnly Property Worksheets As IList(Of IWorksheet) Implements IWorkbook.Worksheets
        Friend Sub New(ByVal folhas As IList(Of IWorksheet))
            Worksheets = folhas
        End Sub
        ''' <summary>
        ''' Close does nothing here; in Syncfusion it closes the workbook.
        ''' </summary>
        Public Sub Close() Implements IWorkbook.Close
        End Sub
    End Class

    Friend Class Worksheet
        Implements IWorksheet, IRange
        Public ReadOnly Property Cells As Object(,) Implements IRange.Cells

        Friend Sub New(ByVal linhas As List(Of Object()))
            Dim usadas = (From l In Enumerable.Range(0, linhas.Count) From c In Enumerable.Range(0, linhas(l).Length)
                          Where Not IsDBNull(linhas(l)(c)) Select l, c).ToList()
            If Not usadas.Any() Then
                Cells = New Object(-1, -1) {}
                Return
            End If
            Dim l0 As Integer = usadas.Min(Function(u) u.l), c0 As Integer = usadas.Min(Function(u) u.c)
            Cells = New Object(usadas.Max(Function(u) u.l) - l0, usadas.Max(Function(u) u.c) - c0) {}
            For l As Integer = 0 To Cells.GetUpperBound(0)
                For c As Integer = 0 To Cells.GetUpperBound(1)
                    Cells(l, c) = If(c + c0 < linhas(l + l0).Length, linhas(l + l0)(c + c0), DBNull.Value)
                Next
            Next
        End Sub

        Public ReadOnly Property UsedRange As IRange Implements IWorksheet.UsedRange
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' The range's first row gives the column names; each further row becomes a data row.
        ''' </summary>
        Public Function ExportDataTable(ByVal range As IRange, ByVal options As ExcelExportDataTableOptions) As DataTable Implements IWorksheet.ExportDataTable
            ' options is ignored, so the range's first row always gives the column names, whereas
            ' Syncfusion takes names from that row only when ColumnNames is passed.
            Dim tabela As New DataTable
            Dim celulas As Object(,) = range.Cells
            For c As Integer = 0 To celulas.GetUpperBound(1)
                Dim sNome As String = Convert.ToString(celulas(0, c))
                If sNome = "" OrElse tabela.Columns.Contains(sNome) Then sNome = "Column" & (c + 1)
                tabela.Columns.Add(sNome, GetType(Object))
            Next
            For l As Integer = 1 To celulas.GetUpperBound(0)
                Dim linha As DataRow = tabela.NewRow()
                For c As Integer = 0 To celulas.GetUpperBound(1)
                    linha(c) = celulas(l, c)
                Next
                tabela.Rows.Add(linha)
            Next
            Return tabela
        End Function
    End Class

End Namespace
