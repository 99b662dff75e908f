' Stand-in for Syncfusion's GridGroupingControl (a paid, licensed package), built on WinForms'
' DataGridView. Only the members the program calls; those that only set a look or a tuning are
' plain properties that change nothing.
Imports System.Collections.ObjectModel
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid

Namespace Syncfusion.Drawing
    Public Class BrushInfo
        Public ReadOnly Property BackColor As Color
        Public Sub New(ByVal cor As Color)
            BackColor = cor
        End Sub
    End Class
End Namespace

Namespace Syncfusion.Windows.Forms
    Public Enum GridVisualStyles
        Office2016White
        Office2016Colorful
    End Enum
End Namespace

Namespace Syncfusion.GridHelperClasses
    Public Class GridDynamicFilter
        ''' <summary>
        ''' Empty body in this stub. Syncfusion's GridDynamicFilter.WireGrid hooks its filtering
        ''' into the grid's filter bar, so no such filtering happens here.
        ''' </summary>
        Public Sub WireGrid(ByVal grid As Object)
        End Sub
    End Class
End Namespace

Namespace Syncfusion.Grouping
    Public Enum EngineOptimizations
        DisableCounters
    End Enum

    ''' <summary>
    ''' One row of the bound table.
    ''' </summary>
    Public Class Record
        Private ReadOnly Linha As DataRowView
        Friend Sub New(ByVal linha As DataRowView)
            Me.Linha = linha
        End Sub
        Public Function GetValue(ByVal sCampo As String) As Object
            Return Linha(sCampo)
        End Function
    End Class

    ''' <summary>
    ''' The bound rows in the grid's current order.
    ''' </summary>
    Public Class Table
        Private ReadOnly Grelha As DataGridView
        Public Property DefaultRecordRowHeight As Integer
        Public Property DefaultColumnHeaderRowHeight As Integer

        Friend Sub New(ByVal grelha As DataGridView)
            Me.Grelha = grelha
        End Sub

        Public ReadOnly Property Records As IList(Of Record)
            Get
                Dim tabela As DataTable = TryCast(Grelha.DataSource, DataTable)
                If tabela Is Nothing Then Return New List(Of Record)
                Return tabela.DefaultView.Cast(Of DataRowView)().Select(Function(l) New Record(l)).ToList()
            End Get
        End Property

        Public ReadOnly Property CurrentRecord As Record
            Get
                Dim linha As DataRowView = TryCast(Grelha.CurrentRow?.DataBoundItem, DataRowView)
                Return If(linha Is Nothing, Nothing, New Record(linha))
            End Get
        End Property
    End Class
End Namespace

Namespace Syncfusion.Windows.Forms.Grid
    Public Enum GridHorizontalAlignment
        Left
        Center
        Right
    End Enum

    Public Enum GridVerticalAlignment
        Top
        Middle
        Bottom
    End Enum

    Public Enum GridShowButtons
        Hide
        Show
    End Enum

    Public Enum GridShowCurrentCellBorder
        HideInactiveSolid
        GrayWhenLostFocus
    End Enum

    Public Enum GridListBoxSelectionColorOptions
        ApplySelectionColor
    End Enum

    <Flags>
    Public Enum GridSelectionFlags
        Row = 1
        AlphaBlend = 128
    End Enum
End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    ''' <summary>
    ''' A cell style: HorizontalAlignment, Format, Interior and TextColor act on it.
    ''' </summary>
    Public Class GridStyleInfo
        Friend ReadOnly Estilo As DataGridViewCellStyle
        Public Property VerticalAlignment As GridVerticalAlignment
        Public Property ShowButtons As GridShowButtons
        Public Property MaxLength As Integer

        Friend Sub New(ByVal estilo As DataGridViewCellStyle)
            Me.Estilo = estilo
        End Sub

        ''' <summary>
        ''' HorizontalAlignment, Format, Interior and TextColor are write-only here. Syncfusion's
        ''' GridStyleInfo properties can also be read back.
        ''' </summary>
        Public WriteOnly Property HorizontalAlignment As GridHorizontalAlignment
            Set(ByVal value As GridHorizontalAlignment)
                Estilo.Alignment = {DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight}(value)
            End Set
        End Property

        Public WriteOnly Property Format As String
            Set(ByVal value As String)
                Estilo.Format = value
            End Set
        End Property

        Public WriteOnly Property Interior As Syncfusion.Drawing.BrushInfo
            Set(ByVal value As Syncfusion.Drawing.BrushInfo)
                Estilo.BackColor = value.BackColor
            End Set
        End Property

        Public WriteOnly Property TextColor As Color
            Set(ByVal value As Color)
                Estilo.ForeColor = value
            End Set
        End Property
    End Class

    Public Class GridAppearance
        Public ReadOnly Property AnyRecordFieldCell As GridStyleInfo
        Friend Sub New(ByVal estilo As DataGridViewCellStyle)
            AnyRecordFieldCell = New GridStyleInfo(estilo)
        End Sub
    End Class

    Public Class GridFilterRowOptions
        Public Property AllowCustomFilter As Boolean
    End Class

    ''' <summary>
    ''' One column of the bound table, acting on the grid's column of the same name.
    ''' </summary>
    Public Class GridColumnDescriptor
        Friend ReadOnly Coluna As DataGridViewColumn
        Public ReadOnly Property Appearance As GridAppearance
        Public ReadOnly Property FilterRowOptions As New GridFilterRowOptions
        Public Property AllowFilter As Boolean

        Friend Sub New(ByVal coluna As DataGridViewColumn)
            Me.Coluna = coluna
            Appearance = New GridAppearance(coluna.DefaultCellStyle)
        End Sub

        Public Property Width As Integer
            Get
                Return Coluna.Width
            End Get
            Set(ByVal value As Integer)
                Coluna.Width = value
            End Set
        End Property

        Public Property HeaderText As String
            Get
                Return Coluna.HeaderText
            End Get
            Set(ByVal value As String)
                Coluna.HeaderText = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Coluna.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Coluna.ReadOnly = value
            End Set
        End Property
    End Class

    Public Class GridColumnDescriptorCollection
        Inherits KeyedCollection(Of String, GridColumnDescriptor)
        Protected Overrides Function GetKeyForItem(ByVal item As GridColumnDescriptor) As String
            Return item.Coluna.Name
        End Function
    End Class

    Public Class GridVisibleColumnDescriptorCollection
        Private ReadOnly Colunas As GridColumnDescriptorCollection
        Friend Sub New(ByVal colunas As GridColumnDescriptorCollection)
            Me.Colunas = colunas
        End Sub
        ''' <summary>
        ''' Hides the column; it stays in the data.
        ''' </summary>
        Public Sub Remove(ByVal sNome As String)
            Colunas(sNome).Coluna.Visible = False
        End Sub
    End Class

    ''' <summary>
    ''' Paints the rows that match Expression, evaluated by the DataTable's expression engine.
    ''' </summary>
    Public Class GridConditionalFormatDescriptor
        Public ReadOnly Property Appearance As New GridAppearance(New DataGridViewCellStyle)
        Public Property Expression As String
    End Class

    Public Class GridTopLevelGroupOptions
        Public Property ShowCaption As Boolean
        Public Property ShowFilterBar As Boolean
        Public Property ShowAddNewRecordAfterDetails As Boolean
        Public Property ShowAddNewRecordBeforeDetails As Boolean
    End Class

    Public Class GridTableOptions
        Public Property AllowSortColumns As Boolean
        Public Property ListBoxSelectionMode As SelectionMode
        Public Property ListBoxSelectionColorOptions As GridListBoxSelectionColorOptions
        Public Property AllowSelection As GridSelectionFlags
    End Class

    Public Class GridModelOptions
        Public Property AlphaBlendSelectionColor As Color
    End Class

    Public Class GridTableModel
        Public ReadOnly Property Options As New GridModelOptions
    End Class

    Public Class GridTableDescriptor
        Private ReadOnly Grelha As DataGridView
        Public ReadOnly Property Columns As New GridColumnDescriptorCollection
        Public ReadOnly Property VisibleColumns As GridVisibleColumnDescriptorCollection
        Public ReadOnly Property ConditionalFormats As New List(Of GridConditionalFormatDescriptor)
        Public ReadOnly Property TopLevelGroupOptions As New GridTopLevelGroupOptions

        Friend Sub New(ByVal grelha As DataGridView)
            Me.Grelha = grelha
            VisibleColumns = New GridVisibleColumnDescriptorCollection(Columns)
        End Sub

        ''' <summary>
        ''' AllowEdit, AllowNew and AllowRemove are write-only in this stub. Syncfusion's
        ''' TableDescriptor properties of these names can also be read.
        ''' </summary>
        Public WriteOnly Property AllowEdit As Boolean
            Set(ByVal value As Boolean)
                Grelha.ReadOnly = Not value
            End Set
        End Property

        Public WriteOnly Property AllowNew As Boolean
            Set(ByVal value As Boolean)
                Grelha.AllowUserToAddRows = value
            End Set
        End Property

        Public WriteOnly Property AllowRemove As Boolean
            Set(ByVal value As Boolean)
                Grelha.AllowUserToDeleteRows = value
            End Set
        End Property
    End Class

    Public Class GridTableControl
        Public ReadOnly Property Table As Table
        Friend Sub New(ByVal tabela As Table)
            Table = tabela
        End Sub
    End Class

    Public Class GridTableControlControlEventArgs
        Inherits EventArgs
        Public ReadOnly Property TableControl As GridTableControl
        Friend Sub New(ByVal controlo As GridTableControl)
            TableControl = controlo
        End Sub
    End Class

    Public Class GridGroupingControl
        Inherits DataGridView

        Public ReadOnly Property Table As Table
        Public ReadOnly Property TableDescriptor As New GridTableDescriptor(Me)
        Public ReadOnly Property TableOptions As New GridTableOptions
        Public ReadOnly Property TableModel As New GridTableModel
        Public ReadOnly Property TopLevelGroupOptions As New GridTopLevelGroupOptions
        Public Property GridVisualStyles As Syncfusion.Windows.Forms.GridVisualStyles
        Public Property EnableAutoSize As Boolean
        Public Property AllowedOptimizations As EngineOptimizations
        Public Property AlphaBlendSelectionColor As Color
        Public Property ShowCurrentCellBorderBehavior As GridShowCurrentCellBorder
        Public Property UseRightToLeftCompatibleTextBox As Boolean
        Public Property VersionInfo As String

        Public Event TableControlCurrentCellControlDoubleClick(ByVal sender As Object, ByVal e As GridTableControlControlEventArgs)

        Public Sub New()
            Table = New Table(Me)
            AutoGenerateColumns = False
        End Sub

        ''' <summary>
        ''' Binds the table, with one column and one column descriptor for each of its columns.
        ''' </summary>
        Public Shadows Property DataSource As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(ByVal value As Object)
                MyBase.DataSource = Nothing
                Columns.Clear()
                TableDescriptor.Columns.Clear()
                TableDescriptor.ConditionalFormats.Clear()
                If value IsNot Nothing Then
                    ' Only a DataTable is accepted here: any other source, such as a DataView or a
                    ' list, throws InvalidCastException on this cast, while Syncfusion's grid
                    ' binds those as well.
                    For Each campo As DataColumn In CType(value, DataTable).Columns
                        Dim coluna As New DataGridViewTextBoxColumn With {.Name = campo.ColumnName, .DataPropertyName = campo.ColumnName, .HeaderText = campo.ColumnName}
                        Columns.Add(coluna)
                        TableDescriptor.Columns.Add(New GridColumnDescriptor(coluna))
                    Next
                End If
                MyBase.DataSource = value
            End Set
        End Property

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            Dim linha As DataRowView = TryCast(Rows(e.RowIndex).DataBoundItem, DataRowView)
            If linha Is Nothing Then Exit Sub
            For Each formato As GridConditionalFormatDescriptor In TableDescriptor.ConditionalFormats
                ' Only the format's BackColor and ForeColor are copied onto the cell. A Format or
                ' HorizontalAlignment set on the format's Appearance is ignored here, unlike
                ' Syncfusion, which applies the whole appearance.
                If linha.Row.Table.Select(formato.Expression).Contains(linha.Row) Then
                    e.CellStyle.BackColor = formato.Appearance.AnyRecordFieldCell.Estilo.BackColor
                    e.CellStyle.ForeColor = formato.Appearance.AnyRecordFieldCell.Estilo.ForeColor
                End If
            Next
        End Sub

        Protected Overrides Sub OnCellDoubleClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(e)
            If e.RowIndex >= 0 Then
                RaiseEvent TableControlCurrentCellControlDoubleClick(Me, New GridTableControlControlEventArgs(New GridTableControl(Table)))
            End If
        End Sub
    End Class

End Namespace
