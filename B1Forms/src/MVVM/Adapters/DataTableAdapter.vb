' Mirrors a list of model objects into a named SAP Business One form data table and sets up a grid
' over it, driven by ControlMap attributes on the item type's properties. The constructor reuses
' an existing table of that name, or creates one and derives its columns from the attributed
' properties, ending with a hidden one-character auxiliary column. Fill and AddItems then compile
' a delegate on each call that writes every mapped property through SetValue. SetValue converts
' decimals, dates and booleans into values the table accepts. ConfigGridColumns expects the grid
' to already have columns named like the table's columns, since it looks each one up by that name.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Reflection
Imports B1.Forms.MVVM.Models

Namespace MVVM.Adapters
    Public Class DataTableAdapter
        Implements IDisposable

        Private _Form As SAPbouiCOM.Form
        Private _ListItemType As System.Type

        ''' <summary>
        ''' GetNormalizedValue writes dates at or before this reference as an empty string, so an
        ''' unset DateTime shows as a blank cell.
        ''' </summary>
        Private Shared _REFDATE As New DateTime(1900, 1, 1)

        Private _ListName As String

        Private _DataTable As SAPbouiCOM.DataTable
        ''' <summary>
        ''' AddColumns appends this column last; ConfigGridColumns hides it, and the column loops
        ''' stop one short of the end to skip it.
        ''' </summary>
        Public Const AUXCOLNAME As String = "#AUX#"

        Public Sub New(ByRef Form As SAPbouiCOM.Form,
                       ListName As String,
                       ListItemType As System.Type)
            _Form = Form
            _ListItemType = ListItemType
            _ListName = ListName
            ' Runs last because GetOrSetDataTable reads the form, list name and item type assigned
            ' above.
            GetOrSetDataTable()
        End Sub

        Private Sub GetOrSetDataTable()
            ' An exception from Item is taken to mean the table does not exist yet; only a newly
            ' created table gets columns, so a reused table keeps the columns it already has.
            Try
                _DataTable = _Form.DataSources.DataTables.Item(_ListName)
            Catch ex As Exception
                _DataTable = _Form.DataSources.DataTables.Add(_ListName)
                AddColumns()
            End Try
        End Sub

        Public ReadOnly Property DataTable As SAPbouiCOM.DataTable
            Get
                Return _DataTable
            End Get
        End Property

        Private Sub AddColumns()
            ' Only properties carrying ControlMap become columns, each named after its property so
            ' the column name can later be resolved back to that property by reflection.
            Dim ColsProperties = _ListItemType.GetProperties() _
                                             .Where(Function(p) p.CustomAttributes.Any(Function(x) x.AttributeType Is GetType(ControlMap))) _
                                             .Select(Function(p)
                                                         Return New With {.Property = p, .ColumnMap = DirectCast(p.GetCustomAttribute(GetType(ControlMap)), ControlMap)}
                                                     End Function)
            If ColsProperties.Count > 0 Then
                ' Order sets column position; properties with equal Order keep their relative
                ' order from GetProperties.
                For Each ColProperty In ColsProperties.OrderBy(Function(x) x.ColumnMap.Order)
                    ' An explicit FieldType uses the attribute's Size; otherwise the field type is
                    ' inferred and the width is fixed at 254.
                    If ColProperty.ColumnMap.FieldType.HasValue Then
                        _DataTable.Columns.Add(ColProperty.Property.Name, ColProperty.ColumnMap.FieldType.Value, ColProperty.ColumnMap.Size)
                    Else
                        _DataTable.Columns.Add(ColProperty.Property.Name, GetDefaultColumnType(ColProperty.Property.PropertyType, ColProperty.ColumnMap.FormatPattern), 254)
                    End If
                Next
                ' Added only when at least one mapped property exists, so a type without
                ' ControlMap properties leaves the table without columns, and Fill then does
                ' nothing.
                _DataTable.Columns.Add(AUXCOLNAME, SAPbouiCOM.BoFieldsType.ft_AlphaNumeric, 1)
            End If
        End Sub

        Public Sub ConfigGridColumns(ByRef Grid As SAPbouiCOM.Grid)
            Grid.Columns.Item(AUXCOLNAME).Visible = False
            ' Stops at Count - 2 to skip the auxiliary column, which AddColumns put last.
            For i As Integer = 0 To _DataTable.Columns.Count - 2
                Dim col = _DataTable.Columns.Item(i)
                Dim gcol = Grid.Columns.Item(col.Name)
                ' Each remaining column name must match a property of the item type, because the
                ' property is looked up by the column name.
                Dim pro As PropertyInfo = _ListItemType.GetProperty(col.Name)
                Dim ColMap As ControlMap = pro.GetCustomAttribute(Of ControlMap)()
                If ColMap IsNot Nothing Then
                    gcol.Type = ColMap.ColumnType
                    ' The column is fetched again after its Type changes, so the cast to
                    ' ComboBoxColumn below works on the column as its new type.
                    gcol = Grid.Columns.Item(col.Name)
                    If ColMap.ColumnType = SAPbouiCOM.BoGridColumnType.gct_ComboBox AndAlso ColMap.ColumnValidValuesHandler IsNot Nothing Then
                        Dim combo = DirectCast(gcol, SAPbouiCOM.ComboBoxColumn)
                        combo.DisplayType = SAPbouiCOM.BoComboDisplayType.cdt_Description
                        If combo.ValidValues IsNot Nothing Then
                            ' Removing index 0 until nothing is left clears values from an earlier
                            ' call, so configuring the grid again does not duplicate entries.
                            Do While combo.ValidValues.Count > 0
                                combo.ValidValues.Remove(0, SAPbouiCOM.BoSearchKey.psk_Index)
                            Loop
                        End If
                        ' The handler type is created through its parameterless constructor; a
                        ' type that does not implement IComboBoxColumnValidValuesHandler is
                        ' ignored and the combo stays empty.
                        Dim validValuesHandler = TryCast(Activator.CreateInstance(ColMap.ColumnValidValuesHandler), IComboBoxColumnValidValuesHandler)
                        If validValuesHandler IsNot Nothing Then validValuesHandler.AddTo(combo)
                    End If
                    gcol.Visible = ColMap.ColumnVisible
                    gcol.Editable = ColMap.ColumnEditable
                    If Not String.IsNullOrEmpty(ColMap.ColumnDescription) Then
                        ' Giving a column a custom caption also turns off sorting on it.
                        gcol.TitleObject.Sortable = False
                        gcol.TitleObject.Caption = ColMap.ColumnDescription
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Formatted values are written as strings, so any property with a FormatPattern gets an
        ''' alphanumeric column; for example, a Decimal with pattern "0.00" gets ft_AlphaNumeric,
        ''' and without a pattern it gets ft_Sum.
        ''' </summary>
        Private Function GetDefaultColumnType(type As Type, formatPattern As String) As SAPbouiCOM.BoFieldsType
            Dim t = Nullable.GetUnderlyingType(type)
            ' A Nullable(Of T) property maps the same way as T.
            t = If(t, type)
            If t Is GetType(DateTime) AndAlso String.IsNullOrEmpty(formatPattern) Then
                Return SAPbouiCOM.BoFieldsType.ft_Date
            ElseIf (t Is GetType(Decimal) OrElse t Is GetType(Double)) AndAlso String.IsNullOrEmpty(formatPattern) Then
                Return SAPbouiCOM.BoFieldsType.ft_Sum
            Else
                Return SAPbouiCOM.BoFieldsType.ft_AlphaNumeric
            End If
        End Function

        ''' <summary>
        ''' Replaces all rows; when the table has no columns, existing rows are left untouched and
        ''' no handlers are attached.
        ''' </summary>
        Public Sub Fill(Items As System.Collections.IList, PropertyChanged As PropertyChangedEventHandler)
            If _DataTable.Columns IsNot Nothing AndAlso _DataTable.Columns.Count > 0 Then
                _DataTable.Rows.Clear()
                AddItems(Items, PropertyChanged)
            End If

        End Sub

        Public Sub AddItems(Items As System.Collections.IList, PropertyChanged As PropertyChangedEventHandler)
            ' An empty list adds nothing.
            If Items.Count = 0 Then Exit Sub

            ' The first item's runtime type closes the generic AddItemsByExpression, so the
            ' compiled property accessors target the actual item class rather than the list's
            ' declared element type.
            Dim runtimetype As System.Type = Items(0).GetType
            Dim selftype As System.Type = MyBase.GetType
            ' Looked up by name, so renaming AddItemsByExpression or SetValue breaks this call at
            ' run time rather than at compile time.
            Dim addItemsMethod As System.Reflection.MethodInfo = selftype.GetMethod("AddItemsByExpression")
            Dim genericAddItemsMethod = addItemsMethod.MakeGenericMethod(New System.Type() {runtimetype})
            genericAddItemsMethod.Invoke(Me, New Object() {Items, PropertyChanged})

        End Sub

        Public Sub AddItemsByExpression(Of T)(Items As System.Collections.IList, PropertyChanged As PropertyChangedEventHandler)
            If _DataTable.Columns IsNot Nothing AndAlso _DataTable.Columns.Count > 0 Then
                Dim selftype As System.Type = MyBase.GetType
                Dim setValueInfo As System.Reflection.MethodInfo = selftype.GetMethod("SetValue")
                Dim paramExpr As ParameterExpression = Expression.Variable(GetType(T), "Item")
                Dim rowIndexExpr As ParameterExpression = Expression.Variable(GetType(Integer), "RowIndex")
                Dim dtExpr As ParameterExpression = Expression.Variable(GetType(SAPbouiCOM.DataTable), "dt")
                Dim expressions As New List(Of Expression)
                ' Builds one SetValue call per column except the auxiliary one, with the column
                ' name and format pattern baked in as constants; for columns Code and Price the
                ' block becomes SetValue("Code", RowIndex, CObj(Item.Code), "", dt), then the same
                ' call for Price.
                For i As Integer = 0 To _DataTable.Columns.Count - 2
                    Dim col As SAPbouiCOM.DataColumn = _DataTable.Columns.Item(i)
                    Dim col_name_const = Expression.Constant(col.Name)
                    Dim col_fmt_const = Expression.Constant(Me.GetFormatPattern(col.Name))
                    ' Building this expression throws if T has no property named like the column.
                    Dim prop = Expression.Convert(Expression.Property(paramExpr, col.Name), GetType(Object))
                    Dim callExpr = Expression.Call(setValueInfo, col_name_const, rowIndexExpr, prop, col_fmt_const, dtExpr)
                    expressions.Add(callExpr)
                Next
                Dim parameterExprs As ParameterExpression() = {paramExpr, rowIndexExpr, dtExpr}
                Dim blk As BlockExpression = Expression.Block(expressions.ToArray)
                Dim lambda As Expression(Of Action(Of T, Integer, SAPbouiCOM.DataTable)) = Expression.Lambda(Of Action(Of T, Integer, SAPbouiCOM.DataTable))(blk, parameterExprs)
                ' Compiled once per call and reused for every item in the list.
                Dim action As Action(Of T, Integer, SAPbouiCOM.DataTable) = lambda.Compile
                For Each Item In Items
                    Dim item_NotifyPropertyChanged As INotifyPropertyChanged
                    item_NotifyPropertyChanged = TryCast(Item, INotifyPropertyChanged)
                    If item_NotifyPropertyChanged IsNot Nothing Then
                        ' Removing the handler before adding it keeps a single subscription per
                        ' item when the same items are filled again.
                        RemoveHandler item_NotifyPropertyChanged.PropertyChanged, PropertyChanged
                        AddHandler item_NotifyPropertyChanged.PropertyChanged, PropertyChanged
                    End If
                    ' Each item gets a newly appended row and writes into the last row index, so
                    ' rows follow list order.
                    _DataTable.Rows.Add(1)
                    Dim rowIndex As Integer = _DataTable.Rows.Count - 1
                    action.Invoke(Item, rowIndex, _DataTable)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Never returns Nothing: a missing attribute or pattern yields an empty string.
        ''' </summary>
        Private Function GetFormatPattern(ColName As String) As String
            Dim pro As PropertyInfo = _ListItemType.GetProperty(ColName)
            Dim ColMap As ControlMap = pro.GetCustomAttribute(Of ControlMap)()
            If ColMap IsNot Nothing AndAlso ColMap.FormatPattern IsNot Nothing Then
                Return ColMap.FormatPattern
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Does the same lookup as the instance overload, but on a given property, so it needs no
        ''' adapter instance.
        ''' </summary>
        Public Shared Function GetFormatPattern(pro As PropertyInfo) As String
            Dim ColMap As ControlMap = pro.GetCustomAttribute(Of ControlMap)()
            If ColMap IsNot Nothing AndAlso ColMap.FormatPattern IsNot Nothing Then
                Return ColMap.FormatPattern
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Public and Shared because the compiled expressions call it by reflection as a static
        ''' method.
        ''' </summary>
        Public Shared Sub SetValue(ColName As String, Index As Integer, RawValue As Object, FormatPattern As String, Dt As SAPbouiCOM.DataTable)
            Dt.SetValue(ColName, Index, GetNormalizedValue(RawValue, FormatPattern))
        End Sub

        Private Shared Function GetNormalizedValue(RawValue As Object,
                                                   FormatPattern As String) As Object
            ' Nothing becomes an empty cell.
            If RawValue Is Nothing Then Return String.Empty

            Dim rawType = RawValue.GetType()
            Dim valueType As Type = Nullable.GetUnderlyingType(rawType)
            If valueType Is Nothing Then
                valueType = rawType
            End If
            If valueType Is GetType(Decimal) Then
                If String.IsNullOrEmpty(FormatPattern) Then
                    ' Without a pattern, a Decimal is returned as a Double to match the ft_Sum
                    ' column chosen for it; with pattern "0.00", the value 12.5 becomes the string
                    ' "12.50".
                    Return Double.Parse(RawValue)
                Else
                    Return Decimal.Parse(RawValue).ToString(FormatPattern)
                End If
            ElseIf valueType Is GetType(DateTime) OrElse valueType Is GetType(Date) Then
                Dim d As DateTime = RawValue
                Console.WriteLine(d)
                ' Dates not after the reference, including DateTime's default, become empty; later
                ' dates default to the yyyyMMdd text form.
                If d > _REFDATE Then
                    If String.IsNullOrEmpty(FormatPattern) Then
                        Return d.ToString("yyyyMMdd")
                    Else
                        Return d.ToString(FormatPattern)
                    End If
                Else
                    Return String.Empty
                End If
            ElseIf valueType Is GetType(Boolean) Then
                ' Booleans are stored as "Y" or "N".
                Return If(CType(RawValue, Boolean), "Y", "N")
            Else
                ' Other types, including Double and String, pass through unchanged.
                Return RawValue
            End If
        End Function

        ''' <summary>
        ''' Only drops this adapter's references; nothing here removes the data table from the form.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    _Form = Nothing
                    _ListItemType = Nothing
                    _DataTable = Nothing
                    _ListName = Nothing
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean
    End Class
End Namespace
