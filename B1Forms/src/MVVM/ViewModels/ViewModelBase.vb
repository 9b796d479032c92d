' Binds an SAP Business One form to a model object by reflection, keeping control values and model
' properties in step in both directions. Init stores the form, model and application, and
' AddBinding registers which control shows which model property. Model PropertyChanged events,
' list CollectionChanged events and item PropertyChanged events push values into single controls
' or into grid DataTables. SAP item events on bound controls read the control or grid cell and
' write it back into the model, while the _Modifier fields mark the source so the resulting
' notification is not echoed back to it. Init must run before any other member, because every path
' reads _View, _Model or _SBOApplication.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Reflection
Imports B1.Forms.MVVM.Models

Namespace MVVM.ViewModels

    Public Class ViewModelBase : Implements IDisposable

        ''' <summary>
        ''' Justificativa: existe um campo na tabela de parceiros de negócio que armazena dataa com o padrão da Microsoft: 30/12/1899
        ''' Este vai ser o valor de referência máxima para validar uma data vazia.
        ''' Qualquer data menor ou menor ou igual, será considerado data vazia.
        ''' </summary>
        Private Shared _REFDATE As Date = New Date(1900, 1, 1)

        Private _View As B1.Forms.Adapters.FormAdapter
        Private WithEvents _Model As ModelBase
        Private _DefaultButton As B1.Forms.Adapters.ButtonAdapter
        ''' <summary>
        ''' Holds the form's plain title, captured on the first SetViewState call, so the status
        ''' suffix is replaced on each call instead of piling up.
        ''' </summary>
        Private _ViewTitle As String
        ''' <summary>
        ''' Duplicates are allowed: one property may be bound to several controls, and lookups by
        ''' control name take the first match.
        ''' </summary>
        Private _BindingList As New List(Of Binding)

        ''' <summary>
        ''' AddBinding sets AllowEdit from whether an add handler was given, so the True default
        ''' only holds for bindings built elsewhere. A binding with AllowEdit False turns off grid
        ''' selection, and context menu entries need both AllowEdit and a handler.
        ''' </summary>
        Public Class Binding
            Public Property ControlName As String
            Public Property ModelPropertyName As String
            Public Property AllowEdit As Boolean = True
            Public Property AddNewEmptyInstanceToListHandler As Action

        End Class

        Public ReadOnly Property View As B1.Forms.Adapters.FormAdapter
            Get
                Return _View
            End Get
        End Property

        Public ReadOnly Property Model As ModelBase
            Get
                Return _Model
            End Get
        End Property

        ''' <summary>
        ''' Assigning _SBOApplication attaches the WithEvents handlers for item, menu and
        ''' right-click events, which fire for every form in the application; this is why the
        ''' handlers compare FormUID with _View.UniqueID. Init ends in OK mode, which also turns on
        ''' the model's change watching when there is a default button.
        ''' </summary>
        Public Sub Init(View As B1.Forms.Adapters.FormAdapter, ModelBase As Models.ModelBase, Optional DefaultButton As B1.Forms.Adapters.ButtonAdapter = Nothing)
            _View = View
            _Model = ModelBase
            _SBOApplication = View.SBOApplication
            _DefaultButton = DefaultButton
            SetViewState(SAPbouiCOM.BoFormMode.fm_OK_MODE)
        End Sub

        ''' <summary>
        ''' Without a default button only the form mode and title change, and the status text stays
        ''' empty, so the title reads "Title (status: )". For a form titled "Pedido" with a default
        ''' button, OK mode gives "Pedido (status: sem modificações)".
        ''' </summary>
        Public Sub SetViewState(State As SAPbouiCOM.BoFormMode)
            Dim stateTranslate As String = String.Empty
            If Not _DefaultButton Is Nothing Then
                Select Case State
                    Case SAPbouiCOM.BoFormMode.fm_FIND_MODE
                        _DefaultButton.Text = "Pesquisar"
                        stateTranslate = "modo pesquisa"
                        _Model.SetWatchingChangesOn(False)
                    Case SAPbouiCOM.BoFormMode.fm_OK_MODE
                        _DefaultButton.Text = "OK"
                        stateTranslate = "sem modificações"
                        _Model.SetWatchingChangesOn(True)
                    ' Update mode and any other mode leave the model's watching setting as the
                    ' previous state set it.
                    Case Else
                        _DefaultButton.Text = "Atualizar"
                        stateTranslate = "modificado"
                End Select
            End If
            _View.SBOForm.Mode = State
            If String.IsNullOrEmpty(_ViewTitle) Then _ViewTitle = _View.Title
            _View.Title = String.Format("{0} (status: {1})", _ViewTitle, stateTranslate)
        End Sub

        ''' <summary>
        ''' A binding without an add handler becomes read-only: AllowEdit is False, its grid gets no
        ''' selection, and it gets no right-click menu entries.
        ''' </summary>
        Public Sub AddBinding(ControlName As String, ModelPropertyName As String, Optional AddNewEmptyInstanceToListHandler As Action = Nothing)
            _BindingList.Add(New Binding With {
                             .ControlName = ControlName,
                            .ModelPropertyName = ModelPropertyName, .AddNewEmptyInstanceToListHandler = AddNewEmptyInstanceToListHandler,
                             .AllowEdit = Not AddNewEmptyInstanceToListHandler Is Nothing
                             })
        End Sub

        ''' <summary>
        ''' Apresentação
        ''' </summary>
        ''' <remarks>Em caso de uso de objetos mais complexos, pode ser usado a interface IBind para implementar métodos que ajudam a configurar a Grid</remarks>
        Public Sub ResetBindings(Optional AfterSetFocusTo As String = Nothing)
            ' The form stays frozen while every bound property is written, and Finally unfreezes
            ' it even when an error is rethrown.
            Try
                _View.SBOForm.Freeze(True)
                ' Distinct is used because SetValueToControls already updates every control bound
                ' to a property, so a property with two bindings is written once rather than
                ' twice.
                Dim distinctBindableProperties = (From b In _BindingList Select b.ModelPropertyName).Distinct
                For Each modelPropertyName In distinctBindableProperties
                    SetValueToControls(modelPropertyName)
                Next
                ' The focus item must exist on the form, or Items.Item throws, and the exception
                ' reaches the caller once the form has been unfrozen.
                If Not String.IsNullOrEmpty(AfterSetFocusTo) Then _View.Items.Item(AfterSetFocusTo).Click(SAPbouiCOM.BoCellClickType.ct_Regular)
            Catch ex As Exception
                Throw
            Finally
                _View.SBOForm.Freeze(False)
            End Try
        End Sub

        ''' <summary>
        ''' Dispatches on the property's declared type: any type implementing IList(Of T) goes to
        ''' grids, and anything else goes to single controls.
        ''' </summary>
        Private Sub SetValueToControls(ModelPropertyName As String)
            Try
                Dim propType = _Model.GetType.GetProperty(ModelPropertyName).PropertyType
                If IsGenericList(propType) Then
                    SetDatatableToGrids(ModelPropertyName)
                Else
                    SetValueToSingleControls(ModelPropertyName)
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' A property declared as List(Of T) or ObservableCollection(Of T) matches, but String does
        ''' not. A property declared as the interface IList(Of T) itself does not match either,
        ''' since ImplementedInterfaces lists only the interfaces that IList(Of T) inherits.
        ''' </summary>
        Private Shared Function IsGenericList(Type As Type) As Boolean
            Return (From x As Type In Type.GetTypeInfo().ImplementedInterfaces Where x.GetTypeInfo().IsGenericType AndAlso x.GetGenericTypeDefinition() Is GetType(IList(Of))).Any
        End Function


        ''' <summary>
        ''' Propriedade do modelo foi alterada
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks>Esse evento acontece automaticamente quando INotifyPropertyChanged é implementado</remarks>
        Private Sub _Model_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Model.PropertyChanged
            ' Errors here are only written to the console and not rethrown, so a control that
            ' fails to update does not make the model's setter fail.
            Try
                _View.SBOForm.Freeze(True)
                If _Disposed Then Return
                ' Any model property change, whether from code or from a control, also moves the
                ' form to update mode, which the close confirmation in the item event handler
                ' depends on.
                SetValueToControls(e.PropertyName)
                SetViewState(SAPbouiCOM.BoFormMode.fm_UPDATE_MODE)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            Finally
                _View.SBOForm.Freeze(False)
            End Try
        End Sub

        Private Sub SetValueToSingleControls(ModelPropertyName As String)
            If _Disposed Then Return
            ' Leaves out the control currently writing into the model, set by SetValueToModel, so
            ' the text being typed is not overwritten by its own formatted value.
            Dim bindsList = From b In _BindingList Where b.ModelPropertyName = ModelPropertyName AndAlso b.ControlName <> _ModifierControlName Select b

            If bindsList.Count > 0 Then
                Dim objProperty = GetProperty(_Model, ModelPropertyName)
                Dim objValue = objProperty.GetValue(_Model)
                ' The optional ControlMap attribute on the model property supplies the format
                ' pattern and, for combo boxes, the type that provides valid values.
                Dim ctrlMapAttr As ControlMap = objProperty.GetCustomAttribute(Of ControlMap)()
                Dim formatPattern = If(ctrlMapAttr Is Nothing, Nothing, ctrlMapAttr.FormatPattern)

                For Each b In bindsList
                    ' Searches child controls recursively and uses the first match; a binding
                    ' whose control is not found is skipped without an error.
                    Dim ctrl = _View.Controls.Find(b.ControlName, True)
                    Dim itm = If(Not ctrl Is Nothing AndAlso ctrl.Length > 0, ctrl.FirstOrDefault, Nothing)
                    If Not itm Is Nothing Then
                        Try
                            ' Compares exact runtime types, so a subclass of one of these adapters
                            ' matches no case and is left unchanged.
                            Select Case itm.GetType()
                                Case GetType(B1.Forms.Adapters.ComboBoxAdapter)
                                    Dim adapter As B1.Forms.Adapters.ComboBoxAdapter = itm
                                    ' The property needs a ControlMap attribute when its combo box
                                    ' has no valid values yet, because the attribute names the
                                    ' type that fills them.
                                    SetValidValuesToComboBox(adapter.SBOComboBox, ctrlMapAttr)
                                    ' The model holds the chosen value, as a person's choice
                                    ' writes it back, so the entry is found by its value.
                                    adapter.SBOComboBox.Select(GetFormatValue(objValue, formatPattern), SAPbouiCOM.BoSearchKey.psk_ByValue)
                                ' Each control has its own Try, so a failure in one control is
                                ' logged and the remaining bindings are still set.
                                Case GetType(B1.Forms.Adapters.CheckBoxAdapter)
                                    Dim adapter As B1.Forms.Adapters.CheckBoxAdapter = itm
                                    adapter.Checked = GetBoolean(objValue)
                                Case GetType(B1.Forms.Adapters.StaticTextAdapter)
                                    Dim adapter As B1.Forms.Adapters.StaticTextAdapter = itm
                                    adapter.Caption = GetFormatValue(objValue, formatPattern)
                                Case GetType(B1.Forms.Adapters.ButtonAdapter)
                                    Dim adapter As B1.Forms.Adapters.ButtonAdapter = itm
                                    adapter.Caption = GetFormatValue(objValue, formatPattern)
                                Case GetType(B1.Forms.Adapters.EditTextAdapter)
                                    Dim adapter As B1.Forms.Adapters.EditTextAdapter = itm
                                    adapter.String = GetFormatValue(objValue, formatPattern)
                            End Select
                        Catch ex As Exception
                            Console.WriteLine(ex.Message)
                        End Try
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Valid values are loaded only while the combo box has none, so repeated refreshes do not
        ''' add duplicates. The handler type needs a parameterless constructor for
        ''' Activator.CreateInstance, and a type that does not implement IComboBoxValidValuesHandler
        ''' adds nothing.
        ''' </summary>
        Private Sub SetValidValuesToComboBox(ByRef comboBox As SAPbouiCOM.ComboBox, Map As ControlMap)
            If comboBox.ValidValues Is Nothing OrElse comboBox.ValidValues.Count = 0 Then
                Dim Provider As MVVM.Adapters.IComboBoxValidValuesHandler = TryCast(Activator.CreateInstance(Map.ColumnValidValuesHandler), MVVM.Adapters.IComboBoxValidValuesHandler)
                If Not Provider Is Nothing Then Provider.AddTo(comboBox)
            End If
        End Sub

        ''' <summary>
        ''' Throws with the property and type named, for example "Property Total not found in X.",
        ''' which is clearer than the NullReferenceException a bare GetProperty result would cause.
        ''' </summary>
        Private Shared Function GetProperty(Obj As Object, PropertyName As String) As PropertyInfo
            Dim objProperty = Obj.GetType.GetProperty(PropertyName)
            If objProperty Is Nothing Then Throw New Exception(String.Format("Property {0} not found in {1}.", PropertyName, Obj.GetType.FullName))
            Return objProperty
        End Function

        ''' <summary>
        ''' Dates at or before _REFDATE become an empty string; later dates use the pattern or, with
        ''' none, day/month/four-digit year. Decimal and Double behave the same way, and other
        ''' values are returned through VB's implicit conversion to String.
        ''' </summary>
        Private Function GetFormatValue(Value As Object, Optional FormatPattern As String = Nothing) As String
            If Value Is Nothing Then Return String.Empty

            Dim vType = Value.GetType

            If vType Is GetType(Date) Then
                Dim d As Date = Value
                If d > _REFDATE Then
                    Return If(String.IsNullOrEmpty(FormatPattern), d.ToString("dd/MM/yyyy"), d.ToString(FormatPattern))
                End If
                Return String.Empty
            ElseIf vType Is GetType(Decimal) Then
                Dim d As Decimal = Value
                ' With no pattern, ten decimals are shown and the culture's group separator is
                ' removed. Under pt-BR, 1234.5 gives "1.234,5000000000" and then "1234,5000000000".
                Return If(String.IsNullOrEmpty(FormatPattern), FormatNumber(d, 10).Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, ""), d.ToString(FormatPattern))
            ElseIf vType Is GetType(Double) Then
                Dim d As Double = Value
                Return If(String.IsNullOrEmpty(FormatPattern), FormatNumber(d, 10).Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, ""), d.ToString(FormatPattern))
            End If

            ' Relies on late implicit conversion, so an Integer 42 gives "42" and a Boolean gives
            ' "True" or "False".
            Return Value
        End Function

        ''' <summary>
        ''' Only a Boolean True or the exact strings "Y" and "S" give True. Lowercase "y", numbers
        ''' such as 1, and Nothing all give False.
        ''' </summary>
        Private Function GetBoolean(Value As Object) As Boolean
            If Value Is Nothing Then Return False
            Dim vType = Value.GetType
            If vType Is GetType(Boolean) Then Return Value
            If vType Is GetType(String) Then
                If Value = "Y" OrElse Value = "S" Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Attached to each observable list by SetDatatableToGrids. Add appends only the new items
        ''' to the grid's table, and Remove rebuilds the whole table, since later rows shift up.
        ''' Replace, Move and Reset actions are ignored and leave the form mode unchanged.
        ''' </summary>
        Private Sub OnCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            Try
                If _Disposed Then Return

                If e.Action = NotifyCollectionChangedAction.Add Then
                    Dim propertyName = GetPropertyNameFromSender(sender)
                    Dim propType = _Model.GetType.GetProperty(propertyName).PropertyType
                    If IsGenericList(propType) Then
                        SetDatatableToGrids(propertyName, e.NewItems)
                    End If
                    SetViewState(SAPbouiCOM.BoFormMode.fm_UPDATE_MODE)
                ElseIf e.Action = NotifyCollectionChangedAction.Remove Then
                    Dim propertyName = GetPropertyNameFromSender(sender)
                    Dim propType = _Model.GetType.GetProperty(propertyName).PropertyType
                    If IsGenericList(propType) Then
                        SetDatatableToGrids(propertyName)
                    End If
                    SetViewState(SAPbouiCOM.BoFormMode.fm_UPDATE_MODE)
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub

        Private Function GetPropertyNameFromSender(sender As Object) As String
            ' Matches the model property whose declared type shares the sender's base type; for an
            ' ObservableCollection(Of Line) sender this means a Collection(Of Line) base. When two
            ' properties share that base type, whichever GetProperties lists first is used.
            Return (From p In _Model.GetType.GetProperties Where p.PropertyType.BaseType Is sender.GetType.BaseType Select p.Name).FirstOrDefault
        End Function

        ''' <summary>
        ''' DataTableAdapter.Fill and AddItems receive this as the handler for item changes. The
        ''' method finds the model list that holds the changed item, marks the form as updated and
        ''' rewrites just that one cell rather than the whole table.
        ''' </summary>
        Private Sub OnPropertyChangedInCollection(sender As Object, e As PropertyChangedEventArgs)
            Try
                If _Disposed Then Return

                ' Candidate properties are those with a generic interface whose first type
                ' argument is exactly the item's runtime type, so an item of a derived type does
                ' not match a list of its base type.
                For Each pro In From p In _Model.GetType.GetProperties() Where p.PropertyType.GetTypeInfo.ImplementedInterfaces.Any(Function(x)
                                                                                                                            Return x.GetTypeInfo.IsGenericType AndAlso x.GetGenericArguments.Count > 0 AndAlso x.GetGenericArguments()(0) Is sender.GetType
                                                                                                                        End Function)
                    Dim lst As IList = pro.GetValue(_Model)
                    If lst Is Nothing Then Continue For
                    Dim Idx As Integer = lst.IndexOf(sender)
                    ' The same item type can appear in several lists, so lists that do not contain
                    ' this instance are skipped.
                    If Idx < 0 Then Continue For
                    SetViewState(SAPbouiCOM.BoFormMode.fm_UPDATE_MODE)
                    Dim propName = GetPropertyNameFromSender(lst)
                    Dim bindsList = From b In _BindingList Where b.ModelPropertyName = propName AndAlso b.ControlName <> _ModifierListName Select b
                    ' When the change came from a grid edit of this same column, the cell already
                    ' shows the value, so only the form mode changes.
                    If bindsList.Count > 0 AndAlso e.PropertyName <> _ModifierListPropertyName Then
                        Dim itemType = lst.GetType.GenericTypeArguments(0)
                        Using dta As New Adapters.DataTableAdapter(_View.SBOForm, propName, itemType)
                            Dim objValue = lst.Item(Idx)
                            Dim propertyInfo = GetProperty(objValue, e.PropertyName)
                            Dim value = propertyInfo.GetValue(objValue)
                            Dim formatPattern = Adapters.DataTableAdapter.GetFormatPattern(propertyInfo)
                            Adapters.DataTableAdapter.SetValue(e.PropertyName, Idx, value, formatPattern, dta.DataTable)
                        End Using
                    End If
                    ' Stops after the first list that contains the item, so an instance held in
                    ' two lists updates only one grid.
                    Exit Sub
                Next
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Esta função monta um DataTable de acordo com a quantidade de propriedades mapeadas na interface IGridColumnMap
        ''' </summary>
        ''' <param name="ListName">Nome da Lista (ex: "Lines" ou "Items")</param>
        Private Sub SetDatatableToGrids(ListName As String, Optional Items As IList = Nothing)
            Try
                _View.SBOForm.Freeze(True)

                Dim bindsList = From b In _BindingList Where b.ModelPropertyName = ListName AndAlso b.ModelPropertyName <> _ModifierListName AndAlso b.ControlName <> _ModifierControlName Select b
                If bindsList.Count > 0 Then
                    Dim objProperty = GetProperty(_Model, ListName)
                    Dim replaceAllRows As Boolean = False
                    Dim objValue = objProperty.GetValue(_Model)
                    If Items Is Nothing Then
                        Items = objValue
                        replaceAllRows = True
                    End If
                    Dim observableList = TryCast(objValue, INotifyCollectionChanged)
                    'update events
                    If Not observableList Is Nothing Then
                        ' Removing before adding keeps exactly one subscription however often the
                        ' grid is refreshed, because removing a handler that is not attached does
                        ' nothing.
                        RemoveHandler observableList.CollectionChanged, AddressOf OnCollectionChanged
                        AddHandler observableList.CollectionChanged, AddressOf OnCollectionChanged
                    End If

                    ' Taken from the list's runtime type, so the list must be a constructed
                    ' generic type, for example List(Of Line), which gives Line.
                    Dim itemType = objValue.GetType.GenericTypeArguments(0)
                    Using dta As New Adapters.DataTableAdapter(_View.SBOForm, ListName, itemType)

                        If replaceAllRows Then
                            dta.Fill(Items, AddressOf OnPropertyChangedInCollection)
                        Else
                            dta.AddItems(Items, AddressOf OnPropertyChangedInCollection)
                        End If

                        ' Grids are assigned the table and reconfigured only when it has rows.
                        If dta.DataTable.Rows.Count > 0 Then
                            For Each bindItem In bindsList
                                ' Marks the grid being assigned, so single-control refreshes that
                                ' run meanwhile skip a binding with this name.
                                _ModifierControlName = bindItem.ControlName
                                Dim grd = TryCast(_View.Items.Item(bindItem.ControlName).Specific, SAPbouiCOM.Grid)
                                If Not grd Is Nothing Then
                                    If Not bindItem.AllowEdit Then
                                        grd.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_None
                                    End If
                                    grd.DataTable = dta.DataTable
                                    ' Runs after the DataTable is assigned, because the grid's
                                    ' columns come from the table.
                                    dta.ConfigGridColumns(grd)
                                    grd.AutoResizeColumns()
                                End If
                                _ModifierControlName = Nothing
                            Next
                        End If
                    End Using
                End If
            Catch ex As Exception
                Throw
            Finally
                _View.SBOForm.Freeze(False)
            End Try
        End Sub

        '----------------- Início do Setvalue

        Private WithEvents _SBOApplication As SAPbouiCOM.Application
        ''' <summary>
        ''' Name of the control that is currently writing into the model. It is set only around the
        ''' property setter call and cleared in a Finally block.
        ''' </summary>
        Private _ModifierControlName As String
        ''' <summary>
        ''' List name and column of a grid cell currently being written into the model. They are set
        ''' and cleared together in SetValueToList.
        ''' </summary>
        Private _ModifierListName As String
        Private _ModifierListPropertyName As String

        ''' <summary>
        ''' Validação de alteração na Form impede alterações diretas nos Controls pelo usuário, para que ele não interfira no processo
        ''' </summary>
        ''' <param name="FormUID"></param>
        ''' <param name="pVal"></param>
        ''' <param name="BubbleEvent"></param>
        ''' <remarks>Utilizar um guardião para setar dados para o Model</remarks>
        Private Sub _SBOApplication_ItemEvent(FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplication.ItemEvent
            Try
                If _Disposed Then Return
                ' MessageBox returns the 1-based index of the pressed button, so 2 means "Não".
                ' Setting BubbleEvent to False cancels the close and keeps the unsaved data; the
                ' second argument makes "Não" the default button.
                If _View.UniqueID = FormUID AndAlso pVal.BeforeAction AndAlso pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_CLOSE AndAlso _View.Mode = SAPbouiCOM.BoFormMode.fm_UPDATE_MODE Then
                    If _SBOApplication.MessageBox("As modificações não foram salvas e serão perdidas. Deseja continuar?", 2, "Sim", "Não") = 2 Then
                        BubbleEvent = False
                        Return
                    End If
                End If
                ' Only user actions that have already succeeded on this form's bound controls are
                ' written back; InnerEvent is excluded because those events are raised by the
                ' client itself.
                If _View.UniqueID = FormUID AndAlso pVal.ActionSuccess AndAlso Not pVal.InnerEvent AndAlso (pVal.EventType = SAPbouiCOM.BoEventTypes.et_COMBO_SELECT OrElse pVal.EventType = SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED OrElse pVal.EventType = SAPbouiCOM.BoEventTypes.et_VALIDATE) AndAlso ControlBindable(pVal.ItemUID) Then
                    Try
                        _View.SBOForm.Freeze(True)
                        ' All three event types follow the same route: an empty ColUID means a
                        ' single control, and otherwise the event is a grid cell at that column
                        ' and row.
                        If pVal.EventType = SAPbouiCOM.BoEventTypes.et_VALIDATE Then
                            If String.IsNullOrEmpty(pVal.ColUID) Then
                                'validate
                                SetValueToModelByControl(pVal.ItemUID)
                            Else
                                'validate grid
                                SetValueToListByControl(pVal.ItemUID, pVal.ColUID, pVal.Row)
                            End If
                        ElseIf pVal.EventType = SAPbouiCOM.BoEventTypes.et_COMBO_SELECT Then
                            If String.IsNullOrEmpty(pVal.ColUID) Then
                                'validate
                                SetValueToModelByControl(pVal.ItemUID)
                            Else
                                'validate grid
                                SetValueToListByControl(pVal.ItemUID, pVal.ColUID, pVal.Row)
                            End If
                        ElseIf pVal.EventType = SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED Then
                            If String.IsNullOrEmpty(pVal.ColUID) Then
                                'validate
                                SetValueToModelByControl(pVal.ItemUID)
                            Else
                                'validate grid
                                SetValueToListByControl(pVal.ItemUID, pVal.ColUID, pVal.Row)
                            End If
                        End If
                    Catch ex As Exception
                        ' Conversion or setter errors from the write-back are shown on the status
                        ' bar instead of being thrown back into the client.
                        _SBOApplication.SetStatusBarMessage(ex.Message, SAPbouiCOM.BoMessageTime.bmt_Short, True)
                    Finally
                        _View.SBOForm.Freeze(False)
                    End Try
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Matches grid bindings as well as single-control bindings, so grid cell events pass this
        ''' check.
        ''' </summary>
        Private Function ControlBindable(ControlName) As Boolean
            Return (From x As Binding In _BindingList Where x.ControlName = ControlName).Any
        End Function

        Private Sub SetValueToModelByControl(ControlName As String)
            Try
                ' Each bound single control must have a UserDataSource named "DS" plus the control
                ' name, cut to 10 characters as the adapters create it; for control "txtCustomer"
                ' that is "DStxtCusto".
                Dim ds As SAPbouiCOM.UserDataSource = _View.DataSources.UserDataSources.Item(Mid(String.Format("DS{0}", ControlName), 1, 10))
                If Not ds Is Nothing Then
                    ' Blank or whitespace-only input becomes Nothing, so a nullable property is
                    ' cleared rather than set to an empty string.
                    Dim value As String = ds.Value.Trim
                    value = If(value = String.Empty, Nothing, value)
                    SetValueToModel(ControlName, value)
                End If
            Catch ex As Exception
                ' The item event handler that called this shows it on the status bar.
                Throw
            End Try
        End Sub

        Private Sub SetValueToModel(ControlName As String, Value As String)
            ' Uses the first binding for the control when a control is bound more than once.
            Dim binding = (From x As Binding In _BindingList Where x.ControlName = ControlName Select x).FirstOrDefault

            If Not binding Is Nothing Then
                Dim objProperty = GetProperty(_Model, binding.ModelPropertyName)
                ' Nullable properties are converted to their underlying type, so an Integer?
                ' property receives an Integer.
                Dim propertyType As Type = If(Nullable.GetUnderlyingType(objProperty.PropertyType), objProperty.PropertyType)
                Dim v As Object = Value
                ' For Booleans only "Y" gives True; any other text, or Nothing, gives False, which
                ' is then passed to ChangeType.
                If propertyType Is GetType(Boolean) Then v = Value = "Y"
                ' ChangeType uses the current culture, so under pt-BR the text "1234,5" becomes
                ' the Decimal 1234.5.
                If Not v Is Nothing Then v = Convert.ChangeType(v, propertyType)
                ' Set before the setter runs, so the PropertyChanged it raises skips this control;
                ' Finally clears it even when the setter throws.
                _ModifierControlName = ControlName
                Try
                    objProperty.SetValue(_Model, v)
                Finally
                    _ModifierControlName = Nothing
                End Try
            End If
        End Sub

        Private Sub SetValueToListByControl(ControlName As String, ColName As String, Row As Integer)
            ' Negative rows and the row header column do not map to a list item property, so they
            ' are ignored.
            If Row < 0 OrElse ColName = "RowsHeader" Then Exit Sub
            Dim Grid = TryCast(_View.SBOForm.Items.Item(ControlName).Specific, SAPbouiCOM.Grid)
            If Not Grid Is Nothing Then
                Dim newValue As Object = Grid.DataTable.GetValue(ColName, Row)
                ' The DataTable's UniqueID is used as the model property name, so each bound
                ' grid's table must carry the list property's name as its ID.
                SetValueToList(Grid.DataTable.UniqueID, ColName, Row, newValue)
            End If
        End Sub

        'Como foi feito o mapeamento para o datatable ?
        ' - Para a grid, as propriedades foram numeradas (0 a x). Através da interface GridAdapter, é possível identificar o nome do objeto
        '   pelo seu indice, do item selecionado na grid, que por sua vez é indexada
        ' - Para o boolean, foi feito a conversão para 'Y' ou 'N' (e vice-versa)
        Private Sub SetValueToList(ListName As String, ListPropertyName As String, ListIndex As Integer, Value As Object)
            Dim theList As IList = TryCast(GetProperty(_Model, ListName).GetValue(_Model), IList)
            If Not theList Is Nothing AndAlso theList.Count > 0 Then
                ' Grid row numbers are used directly as list indexes, so row order must match list
                ' order. A row past the end of the list throws, and the item event handler shows
                ' the error on the status bar.
                Dim objListValue = theList.Item(ListIndex)

                Dim objProperty = GetProperty(objListValue, ListPropertyName)
                Dim propertyType As Type = If(Nullable.GetUnderlyingType(objProperty.PropertyType), objProperty.PropertyType)
                Dim v As Object
                If propertyType Is GetType(Boolean) AndAlso Value.GetType Is GetType(String) Then
                    v = (Value = "Y")
                Else
                    ' For example, a Double of 2.5 written to an Integer column becomes 2, because
                    ' Convert rounds halves to the even number.
                    v = If(Value Is Nothing, Nothing, Convert.ChangeType(Value, propertyType))
                End If

                ' Set for the length of the setter, so OnPropertyChangedInCollection does not
                ' rewrite the cell that produced the value.
                _ModifierListName = ListName
                _ModifierListPropertyName = ListPropertyName
                Try
                    objProperty.SetValue(objListValue, v)
                Finally
                    _ModifierListName = Nothing
                    _ModifierListPropertyName = Nothing
                End Try
            End If
        End Sub
#Region "Implementação da Interface IBindList para setar valores nas listas do Model"
        Private Sub _SBOApplication_MenuEvent(ByRef pVal As SAPbouiCOM.MenuEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplication.MenuEvent
            Try
                If _Disposed Then Return
                ' Menus "1281" and "1282" raise the setup events before the client acts and set
                ' the form mode after it; each Raise method acts only when this form is the active
                ' form.
                If pVal.BeforeAction Then
                    If pVal.MenuUID = "1281" Then
                        RaiseSetupSearchBeforeAction()
                    ElseIf pVal.MenuUID = "1282" Then
                        RaiseSetupAddBeforeAction()
                    End If
                Else
                    If pVal.MenuUID = "1281" Then
                        RaiseSetupSearchAfterAction()
                    ElseIf pVal.MenuUID = "1282" Then
                        RaiseSetupAddAfterAction()
                    End If
                    If pVal.MenuUID.Contains("$$") AndAlso pVal.MenuUID.Split("$"c)(0) = _View.UniqueID Then
                        ' Split on single "$": for form "F1", grid "grd" and mode "A", the ID
                        ' "F1$$grd$$A" yields F1, "", grd, "", A. Index 0 is the form, so only its
                        ' view model acts; index 2 is the grid and index 4 is the mode, so form and
                        ' grid UIDs must not contain "$".
                        Dim GridUID As String = pVal.MenuUID.Split("$"c)(2)
                        Dim bind = (From x In _BindingList Where x.ControlName = GridUID).FirstOrDefault
                        If Not bind Is Nothing AndAlso Not bind.AddNewEmptyInstanceToListHandler Is Nothing Then
                            Dim Mode As String = pVal.MenuUID.Split("$"c)(4)
                            If Mode = "A" Then
                                ' What the add handler does is defined by whoever registered the
                                ' binding; the grid shows a new row only when the list reports the
                                ' addition through CollectionChanged.
                                bind.AddNewEmptyInstanceToListHandler.Invoke()
                            ElseIf Mode = "D" Then
                                RemoveSelectedLines(GridUID)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                _SBOApplication.SetStatusBarMessage(ex.Message, SAPbouiCOM.BoMessageTime.bmt_Short, True)
            End Try
        End Sub

        Private Sub _SBOApplication_RightClickEvent(ByRef eventInfo As SAPbouiCOM.ContextMenuInfo, ByRef BubbleEvent As Boolean) Handles _SBOApplication.RightClickEvent
            Try
                If _Disposed Then Return
                If eventInfo.FormUID = _View.UniqueID AndAlso IsAGridBindable(eventInfo.ItemUID) Then
                    ' Both entries are added under menu "1280" on the before-action pass and
                    ' removed on the after-action pass of the same right click. Because the add
                    ' and remove use the same UIDs from GetMenuUID, the pair must match.
                    If eventInfo.BeforeAction Then
                        AddRightClickAddNewLine(GetMenuUID(eventInfo.ItemUID, "A"))
                        AddRightClickRemoveLine(GetMenuUID(eventInfo.ItemUID, "D"))
                    Else
                        _SBOApplication.Menus.RemoveEx(GetMenuUID(eventInfo.ItemUID, "A"))
                        _SBOApplication.Menus.RemoveEx(GetMenuUID(eventInfo.ItemUID, "D"))
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' For form "F1" and grid "grd" with mode "A", returns "F1$$grd$$A", the format the menu
        ''' event handler splits.
        ''' </summary>
        Private Function GetMenuUID(GridUID As String, Mode As String)
            Return String.Format("{0}$${1}$${2}", _View.UniqueID, GridUID, Mode)
        End Function

        Private Sub AddRightClickAddNewLine(MenuUID As String)
            Try
                Dim menus As SAPbouiCOM.Menus = _SBOApplication.Menus.Item("1280").SubMenus
                Dim menupar As SAPbouiCOM.MenuCreationParams
                menupar = _SBOApplication.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_MenuCreationParams)
                menupar.UniqueID = MenuUID
                menupar.String = "Adicionar nova linha"
                menupar.Type = SAPbouiCOM.BoMenuType.mt_STRING
                menupar.Enabled = True
                ' Any failure here, such as a problem creating the entry, is only logged, so the
                ' rest of the right click is unaffected.
                menus.AddEx(menupar)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub

        Private Sub AddRightClickRemoveLine(MenuUID As String)
            Try
                Dim menus As SAPbouiCOM.Menus = _SBOApplication.Menus.Item("1280").SubMenus
                Dim menupar As SAPbouiCOM.MenuCreationParams
                menupar = _SBOApplication.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_MenuCreationParams)
                menupar.UniqueID = MenuUID
                menupar.String = "Remover linha(s) selecionada(s)"
                menupar.Type = SAPbouiCOM.BoMenuType.mt_STRING
                menupar.Enabled = True
                menus.AddEx(menupar)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Any error, such as an ItemUID that is not an item on the form, gives False rather than
        ''' stopping the right-click handler.
        ''' </summary>
        Private Function IsAGridBindable(ItemUID As String) As Boolean
            Try
                Dim Grid = TryCast(_View.Items.Item(ItemUID).Specific, SAPbouiCOM.Grid)
                Return Not Grid Is Nothing AndAlso (From x In _BindingList Where x.ControlName = ItemUID AndAlso x.AllowEdit AndAlso Not x.AddNewEmptyInstanceToListHandler Is Nothing).Any
            Catch
                Return False
            End Try
        End Function

        Private Sub RemoveSelectedLines(GridUID As String)
            Dim Selected As New List(Of Integer)
            Dim Grid = TryCast(_View.Items.Item(GridUID).Specific, SAPbouiCOM.Grid)
            ' Collects the selected row indexes in the order they were selected, and treats them
            ' as list indexes.
            For i As Integer = 0 To Grid.Rows.SelectedRows.Count - 1
                Selected.Add(Grid.Rows.SelectedRows.Item(i, SAPbouiCOM.BoOrderType.ot_SelectionOrder))
            Next
            ' The menu event handler catches this and shows it on the status bar.
            If Selected.Count = 0 Then Throw New Exception("Nenhuma linha selecionada para exclusão.")
            Dim Bind = (From x In _BindingList Where x.ControlName = GridUID).FirstOrDefault
            Dim objProperty = _Model.GetType.GetProperty(Bind.ModelPropertyName)
            Dim objValue = objProperty.GetValue(_Model)
            Dim theList As IList = TryCast(objValue, IList)
            If Not theList Is Nothing Then
                ' Items are gathered before any removal because removing by index would shift
                ' later rows; with rows 1 and 3 of four selected, deleting index 1 first would
                ' move old row 3 to index 2. An observable list raises Remove for each item, and
                ' each Remove rebuilds the grid.
                Dim objToRemove As New List(Of Object)
                For Each Idx In Selected
                    objToRemove.Add(theList.Item(Idx))
                Next
                For Each obj In objToRemove
                    theList.Remove(obj)
                Next
            End If
        End Sub

#End Region

#Region "Validações de Eventos de MessageBox ao tentar Adicionar ou Pesquisar na Form"
        ''' <summary>
        ''' Raised on the before-action pass of menu "1281" when this form is active, so handlers
        ''' run before the form mode changes.
        ''' </summary>
        Public Event OnSetupSearch()

        Private Sub RaiseSetupSearchBeforeAction()
            Try
                If _SBOApplication.Forms.ActiveForm.UniqueID = _View.UniqueID Then
                    RaiseEvent OnSetupSearch()
                End If
            Catch ex As Exception
                Console.WriteLine(ex)
            End Try
        End Sub

        Private Sub RaiseSetupSearchAfterAction()
            Try
                If _SBOApplication.Forms.ActiveForm.UniqueID = _View.UniqueID Then
                    SetViewState(SAPbouiCOM.BoFormMode.fm_FIND_MODE)
                End If
            Catch ex As Exception
                Console.WriteLine(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Raised on the before-action pass of menu "1282" when this form is active.
        ''' </summary>
        Public Event OnSetupAdd()

        Private Sub RaiseSetupAddBeforeAction()
            Try
                If _SBOApplication.Forms.ActiveForm.UniqueID = _View.UniqueID Then
                    RaiseEvent OnSetupAdd()
                End If
            Catch ex As Exception
                Console.WriteLine(ex)
            End Try
        End Sub

        ''' <summary>
        ''' After menu "1282" the form goes back to OK mode, which turns model change watching on
        ''' again when there is a default button.
        ''' </summary>
        Private Sub RaiseSetupAddAfterAction()
            Try
                If _SBOApplication.Forms.ActiveForm.UniqueID = _View.UniqueID Then
                    SetViewState(SAPbouiCOM.BoFormMode.fm_OK_MODE)
                End If
            Catch ex As Exception
                Console.WriteLine(ex)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Each event handler checks this flag and returns, so events that arrive after Dispose are
        ''' ignored.
        ''' </summary>
        Private _Disposed As Boolean
        ''' <summary>
        ''' Setting _SBOApplication and _Model to Nothing detaches their WithEvents handlers. The
        ''' flag is set even when disposing is False, and a second call changes nothing else.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(disposing As Boolean)
            If Not Me._Disposed Then
                If disposing Then
                    _SBOApplication = Nothing
                    _DefaultButton = Nothing
                    _View = Nothing
                    _Model = Nothing
                    _BindingList = Nothing
                    _ViewTitle = Nothing
                End If
            End If
            _Disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
