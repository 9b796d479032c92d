Imports SAPbouiCOM

Namespace Interfaces
    ''' <summary>
    ''' Only CollapseLevel, DataTable and SelectionMode hold values, as auto-properties. Every other
    ''' member throws NotImplementedException, so callers must reach only those three.
    ''' </summary>
    Public Class SBOGrid
        Implements IGrid
        ''' <summary>
        ''' CollapseLevel is stored as given, with no range check, and stays 0 until a caller
        ''' assigns it.
        ''' </summary>
        Public Property CollapseLevel As Integer Implements IGrid.CollapseLevel

        ''' <summary>
        ''' DataTable starts as Nothing and only keeps the reference it is given, so callers must
        ''' assign it before reading it.
        ''' </summary>
        Public Property DataTable As SAPbouiCOM.DataTable Implements IGrid.DataTable

        ''' <summary>
        ''' Rows throws on every read, even after DataTable is set, so row data here is reachable
        ''' only through the DataTable property.
        ''' </summary>
        Public ReadOnly Property Rows As GridRows Implements IGrid.Rows
            Get
                Throw New NotImplementedException()
            End Get
        End Property


        ''' <summary>
        ''' SelectionMode holds the enum's default value of 0 until assigned, and storing a value
        ''' triggers nothing else in this class.
        ''' </summary>
        Public Property SelectionMode As BoMatrixSelect Implements IGrid.SelectionMode


        Public ReadOnly Property CommonSetting As CommonSetting Implements IGrid.CommonSetting
            Get
                Throw New NotImplementedException()
            End Get
        End Property


        Public ReadOnly Property Item As Item Implements IGrid.Item
            Get
                Throw New NotImplementedException()
            End Get
        End Property


        Public ReadOnly Property RowHeaders As RowHeaders Implements IGrid.RowHeaders
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>
        ''' Columns throws too, so column setup cannot be done through this class.
        ''' </summary>
        Public ReadOnly Property Columns As GridColumns Implements IGrid.Columns
            Get
                Throw New NotImplementedException()
            End Get
        End Property


        Public Sub AutoResizeColumns() Implements IGrid.AutoResizeColumns
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' SetCellFocus throws before it reads RowNum or colNum, so no index is ever checked.
        ''' </summary>
        Public Sub SetCellFocus(ByVal RowNum As Integer, ByVal colNum As Integer) Implements IGrid.SetCellFocus
            Throw New NotImplementedException()
        End Sub

        Public Function GetCellFocus() As CellPosition Implements IGrid.GetCellFocus
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' GetDataTableRowIndex returns no mapping for any rowIndex, including 0, and throws
        ''' instead.
        ''' </summary>
        Public Function GetDataTableRowIndex(ByVal rowIndex As Integer) As Integer Implements IGrid.GetDataTableRowIndex
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
