' Stand-in for the Infragistics WPF data grid (Infragistics.Windows.DataPresenter), which cannot be
' had here: only the members that DALLAVIK uses. The grid shows its DataSource rows with the
' declared fields; nothing more.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://infragistics.com/DataPresenter", "Infragistics.Windows.DataPresenter")>

Namespace Windows.DataPresenter

    Public Enum GroupByAreaLocation
        None
        AboveDataArea
    End Enum

    Public Class XamDataGrid
        Inherits DataGrid

        Public Property GroupByAreaLocation As GroupByAreaLocation
        Public Property FieldLayoutSettings As New FieldLayoutSettings
        Public Property FieldSettings As New FieldSettings
        Public ReadOnly Property FieldLayouts As New ObservableCollection(Of FieldLayout)

        ''' <summary>
        ''' The rows to show. Setting it lays out one column for each declared field.
        ''' </summary>
        Public Property DataSource As IEnumerable
            Get
                Return ItemsSource
            End Get
            Set(value As IEnumerable)
                AutoGenerateColumns = FieldLayoutSettings.AutoGenerateFields
                CanUserAddRows = FieldLayoutSettings.AllowAddNew
                CanUserDeleteRows = FieldLayoutSettings.AllowDelete
                IsReadOnly = Not FieldSettings.AllowEdit
                Columns.Clear()
                For Each layout As FieldLayout In FieldLayouts
                    For Each fld As Field In layout.Fields
                        Columns.Add(New DataGridTextColumn With {.Header = fld.Label, .Binding = New Binding(fld.Name)})
                    Next
                Next
                ItemsSource = value
            End Set
        End Property
    End Class

    Public Class FieldLayoutSettings
        Public Property AutoGenerateFields As Boolean = True
        Public Property AllowAddNew As Boolean
        Public Property AllowDelete As Boolean
    End Class

    Public Class FieldSettings
        Public Property AllowEdit As Boolean = True
    End Class

    <ContentProperty("Fields")>
    Public Class FieldLayout
        Public ReadOnly Property Fields As New ObservableCollection(Of Field)
    End Class

    Public Class Field
        Public Property Name As String
        Public Property Label As Object
    End Class

    ''' <summary>
    ''' One row of the grid: its cells by field name.
    ''' </summary>
    Public Class DataRecord
        Public ReadOnly Property Cells As New CellCollection
    End Class

    Public Class CellCollection
        Private ReadOnly m_dicCells As New Dictionary(Of String, Cell)

        Default Public ReadOnly Property Item(ByVal name As String) As Cell
            Get
                If Not m_dicCells.ContainsKey(name) Then
                    m_dicCells.Add(name, New Cell)
                End If
                Return m_dicCells(name)
            End Get
        End Property
    End Class

    Public Class Cell
        Public Property Value As Object
        Friend ReadOnly Presenter As New CellValuePresenter
    End Class

    ''' <summary>
    ''' The element that shows a cell, with the editor it holds.
    ''' </summary>
    Public Class CellValuePresenter
        Public Property Editor As Object

        Public Shared Function FromCell(ByVal cell As Cell) As CellValuePresenter
            Return cell.Presenter
        End Function
    End Class

End Namespace
