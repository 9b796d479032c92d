' Wraps a Windows Forms UserControl around an SAP Business One UI form, so a screen can be laid
' out in the designer and then built in the client. Before Show, property setters write into a
' placeholder form object. Show then creates the real form, either from scratch (copying the
' placeholder's values and child controls into it) or from XML cached by Name and namespace, and
' from then on the same setters write to the live form. When WithEvents is set, application item
' and menu events are routed through this adapter, which raises its own events for its UniqueID
' and blocks other forms while Modal is set. Dispose removes the filters, drops the form
' references, keeps the shared form count in step with Show and may exit the application once that
' count reaches zero.
Imports System.ComponentModel

Namespace Adapters

    <DefaultEvent("et_FORM_LOAD")>
    Partial Public Class FormAdapter
        Inherits UserControl

#Region "Declarations"

        ''' <summary>
        ''' Set at the start of each Show from ApplicationAdapter; SetWithEvents copies it to the
        ''' event-bound field that connects the handlers.
        ''' </summary>
        Private _SBOApplication As SAPbouiCOM.Application
        ''' <summary>
        ''' Before Show this is the placeholder that the designer-facing properties write to; Show
        ''' points it at the live form, so afterwards both fields refer to the same object and the
        ''' same setters change the real form.
        ''' </summary>
        Private _DesignerForm As SAPbouiCOM.IForm
        ''' <summary>
        ''' Holds a placeholder until Show replaces it with the form returned by Forms.AddEx; the
        ''' pass-through properties and the event handler read it, and Dispose sets it to Nothing.
        ''' </summary>
        Private _Form As SAPbouiCOM.IForm
        ''' <summary>
        ''' Read by both application event handlers: while True, events from other forms refocus
        ''' this one and are cancelled, and every menu event is cancelled.
        ''' </summary>
        Private _ModalForm As Boolean = False
        ''' <summary>
        ''' When True, Show looks the form up in the ApplicationAdapter cache by Name and namespace
        ''' and, on a miss, stores the built form's XML there.
        ''' </summary>
        Private _Cacheable As Boolean = True
        ''' <summary>
        ''' Read by Show and by Dispose, so it must be set before Show for filter registration and
        ''' removal to match.
        ''' </summary>
        Private _WithEvents As Boolean = False
        ''' <summary>
        ''' Read only by LocationCenterByDesktop.
        ''' </summary>
        Private _LocationCenter As Boolean = False
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Private _UniqueID As String
        ''' <summary>
        ''' Cast to BoFormBorderStyle only when a form is built from scratch; a form created from
        ''' cache takes its border from the cached XML.
        ''' </summary>
        Private _BorderType As Integer
        ''' <summary>
        ''' Cache behind FormTypeEx, filled on first read so that RemoveEventFilters in Dispose
        ''' passes the same type string that SetWithEvents registered.
        ''' </summary>
        Private _FormTypeExAux As String

        Private _KnowledgeBaseButton As SAPbouiCOM.Item
        ''' <summary>
        ''' Item UID used both to find or create the picture item and to recognise clicks on it in
        ''' the item event handler.
        ''' </summary>
        Private Const _KnowledgeBaseButtonUID As String = "btn$KB$"

        ''' <summary>
        ''' Created lazily by SetProgressBarMsg and released by CloseProgressBar, which Dispose also
        ''' calls.
        ''' </summary>
        Private _ProgressBar As Global.B1.Forms.Forms.ProgressBar
        ''' <summary>
        ''' Set by the progress bar's OnCloseEvent; the next SetProgressBarMsg then discards that
        ''' bar and opens a new one.
        ''' </summary>
        Private _EnforceClose As Boolean

        ' Flag: Has Dispose already been called?
        Private _Disposed As Boolean = False
        ' Flag: Has Show counted this form in FormCount?
        Private _Counted As Boolean = False

#End Region

        ''' <summary>
        ''' Both fields start as separate placeholder objects, so properties such as Title, Mode and
        ''' Visible can be set and read before Show creates the real form.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            _DesignerForm = New Interfaces.SBOForm
            _Form = New Interfaces.SBOForm
        End Sub

        ''' <summary>
        ''' Creates the screen either from scratch or from cached XML, then adds the event filters,
        ''' counts the screen and registers it for recycling. If a screen with this UniqueID is
        ''' already open, that screen is selected and an exception is thrown, leaving the open screen
        ''' and its adapter as they were. Any other failure disposes this adapter and rethrows.
        ''' </summary>
        Public Sub Show()
            ' Set only when a form with this UniqueID is already open. The Catch filter below
            ' tests it, so only failures that happen while it is still Nothing dispose this
            ' adapter.
            Dim form As SAPbouiCOM.Form = Nothing
            Try
                'Get Application
                _SBOApplication = ApplicationAdapter.GetApplication()

                'Get form if already opened
                form = GetOpenForm()

                'Check if alredy opened
                If form IsNot Nothing Then
                    'Show already opened
                    form.Select()
                    ' Because form is set at this point, the Catch filter evaluates to False and
                    ' the exception leaves Show without Dispose running on this adapter.
                    Throw New Exception(String.Format("Formulário '{0}' já aberto.", form.Title))
                Else
                    'Get SBO Form definition id form is cacheable and already exists
                    Dim cache As ApplicationAdapter.FormCacheItem = Nothing

                    'Is cacheable?
                    If Cacheable Then
                        ' A hit means a form with this Name and namespace was built and stored
                        ' earlier, so the item-by-item construction below is skipped.
                        cache = ApplicationAdapter.GetFormFromCache(Name, Me.GetType.Namespace)
                    End If

                    'Check if is cacheable and already in cache
                    If cache Is Nothing Then

                        'Create form
                        Dim fcp As SAPbouiCOM.FormCreationParams = CType(_SBOApplication.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_FormCreationParams), SAPbouiCOM.FormCreationParams)
                        ' The same UniqueID text is later replaced by a "{UniqueID}" placeholder
                        ' in the cached XML, so each reuse of the cache can give its form a new
                        ' ID.
                        fcp.UniqueID = UniqueID
                        fcp.BorderStyle = CType(BorderType, SAPbouiCOM.BoFormBorderStyle)
                        ' FormType is the control's Name, which is also the cache key.
                        fcp.FormType = Name
                        _Form = _SBOApplication.Forms.AddEx(fcp)
                        ' Kept hidden while items are added; the visibility set before Show is
                        ' applied only after LoadControls.
                        _Form.Visible = False


                        'Setup knowledge base
                        SetupKnowledgeBase()

                        ' A hidden button with UID "1" is always added on this path and is later
                        ' made the default button, overriding any DefButton that LoadProperties
                        ' copied.
                        Dim defaultButton As SAPbouiCOM.Item = _Form.Items.Add("1", SAPbouiCOM.BoFormItemTypes.it_BUTTON)
                        defaultButton.Visible = False
                        defaultButton.Top = 6
                        defaultButton.Left = 6

                        'Position form in the center of desktop
                        LocationCenterByDesktop()

                        'Load properties from 'Windows Form'
                        LoadProperties(_DesignerForm, _Form)

                        'Preserve previus visible state
                        Dim previousVisibleState = _DesignerForm.Visible

                        'Preserve previus window state
                        Dim previousWindowState = _DesignerForm.State

                        'SBO Form definition is now SBO Application form
                        _DesignerForm = _Form

                        'Load controls from 'Windows Form'
                        LoadControls()

                        'Update with properties from 'Windows Form'
                        _Form.State = previousWindowState
                        ' State and visibility were captured from the placeholder before the swap,
                        ' because afterwards _DesignerForm is the live form, which was hidden
                        ' above.
                        _Form.Visible = previousVisibleState
                        _Form.DefButton = "1"

                        ' The XML is taken after the knowledge base item, the hidden button and
                        ' the child controls were added, so a cached Show gets them through
                        ' XmlData. String.Replace swaps every substring: with a UniqueID of "F1",
                        ' every "F1" anywhere in the XML becomes "{UniqueID}".
                        cache = New ApplicationAdapter.FormCacheItem With {.Name = Name,
                                                                           .Namespace = Me.GetType.Namespace,
                                                                           .Version = My.Application.Info.Version.ToString,
                                                                           .Xml = _Form.GetAsXML().Replace(UniqueID, "{UniqueID}")
                                                                           }
                        ' Stored under the same Name and namespace that the lookup above uses, so
                        ' the next cacheable Show with that pair takes the cached branch.
                        ApplicationAdapter.AddFormToCache(cache)

                    Else
                        'Create form
                        Dim fcp As SAPbouiCOM.FormCreationParams = CType(_SBOApplication.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_FormCreationParams), SAPbouiCOM.FormCreationParams)
                        ' No LoadProperties call on this path: title, size and position come from
                        ' the cached XML, and of the placeholder's values only Visible is applied.
                        fcp.XmlData = cache.Xml
                        ' The new form gets this instance's own UniqueID through this parameter.
                        fcp.UniqueID = UniqueID
                        _Form = _SBOApplication.Forms.AddEx(fcp)
                        _Form.Visible = _DesignerForm.Visible

                        'SBO Form definition is now SBO Application form
                        _DesignerForm = _Form
                        ' Runs again so every child adapter is handed the newly created form.
                        LoadControls()
                    End If

                    'Setup with events
                    SetWithEvents()

                    'Increment form count
                    ApplicationAdapter.FormCount = ApplicationAdapter.FormCount + 1
                    ' Lets Dispose decrement FormCount only for a form that this Show actually
                    ' counted.
                    _Counted = True

                    'Recycler
                    ApplicationAdapter.RegisterToRecycle(Me, UniqueID)

                End If
            Catch ex As Exception When form Is Nothing
                'Error, ensure will be released
                Dispose()
                'Throw
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Forms.Item throws when no form has the given UID, so any exception from it is turned
        ''' into Nothing. In Show this is the first read of UniqueID, which is where the ID gets
        ''' generated.
        ''' </summary>
        Private Function GetOpenForm() As SAPbouiCOM.Form
            Dim ret As SAPbouiCOM.Form
            Try
                ret = _SBOApplication.Forms.Item(UniqueID)
            Catch
                ret = Nothing
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Public so callers can copy between any two IForm objects; Show uses it once, from the
        ''' placeholder to the freshly created form, while the placeholder still holds the values
        ''' set before Show.
        ''' </summary>
        Public Sub LoadProperties(ByVal DesignerObj As SAPbouiCOM.IForm, ByVal ConcreteObj As SAPbouiCOM.IForm)
            ConcreteObj.AutoManaged = DesignerObj.AutoManaged
            ConcreteObj.DefButton = DesignerObj.DefButton
            ConcreteObj.PaneLevel = DesignerObj.PaneLevel
            ConcreteObj.SupportedModes = DesignerObj.SupportedModes
            ConcreteObj.Title = DesignerObj.Title
            ConcreteObj.Top = DesignerObj.Top
            ConcreteObj.Left = DesignerObj.Left
            ConcreteObj.ClientWidth = DesignerObj.ClientWidth
            ConcreteObj.ClientHeight = DesignerObj.ClientHeight
            ConcreteObj.Width = DesignerObj.Width
            ' Height gets 26 added: a designer height of 300 becomes 326 on the SBO form, while
            ' Width is copied unchanged.
            ConcreteObj.Height = DesignerObj.Height + 26
            ConcreteObj.ReportType = DesignerObj.ReportType
        End Sub

        ''' <summary>
        ''' Hands SBOForm to every child control by calling its LoadControlSBO method through
        ''' reflection. Edit text and combo box adapters go first (exact types only, not
        ''' subclasses), then all other children, each group in Controls order. Every child must
        ''' have one public LoadControlSBO taking one argument. Otherwise GetMethod returns Nothing
        ''' or throws, and the failure propagates; inside Show that disposes the adapter.
        ''' </summary>
        Private Sub LoadControls()
            If Me.Controls IsNot Nothing Then
                Dim localControls = Me.Controls.Cast(Of Object).Where(Function(c) c.GetType = GetType(EditTextAdapter) OrElse c.GetType = GetType(ComboBoxAdapter))
                For Each control In localControls
                    ' SBOForm is the live form here because Show swaps the fields just before
                    ' calling this.
                    control.GetType.GetMethod("LoadControlSBO").Invoke(control, New Object() {SBOForm})
                Next
                Dim localOtherControls = Me.Controls.Cast(Of Object).Where(Function(c) c.GetType <> GetType(EditTextAdapter) AndAlso c.GetType <> GetType(ComboBoxAdapter))
                For Each control In localOtherControls
                    control.GetType.GetMethod("LoadControlSBO").Invoke(control, New Object() {SBOForm})
                Next
            End If
        End Sub

#Region "Forms with events"

        ''' <summary>
        ''' Assigning the application to _SBOApplicationWithEvents connects the ItemEvent and
        ''' MenuEvent handlers below through their Handles clauses. Then 13 event types are
        ''' registered for this form type with ApplicationAdapter.SetEventFilterEx.
        ''' </summary>
        Private Sub SetWithEvents()
            'Setup with events
            If [WithEvents] Then
                _SBOApplicationWithEvents = _SBOApplication

                ' FormTypeEx is cached on its first read; if something read it before Show, the
                ' placeholder's TypeEx is what gets registered here and removed later.
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_CLOSE, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_ADD, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_DELETE, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_UPDATE, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DEACTIVATE, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_KEY_DOWN, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_LOAD, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_MENU_HILIGHT, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_RESIZE, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_UNLOAD, FormTypeEx)
                ApplicationAdapter.SetEventFilterEx(SAPbouiCOM.BoEventTypes.et_MENU_CLICK, FormTypeEx)
            End If
        End Sub

        ''' <summary>
        ''' Must list exactly the event types that SetWithEvents registers. Dispose calls it before
        ''' clearing the form fields and the FormTypeEx cache.
        ''' </summary>
        Private Sub RemoveEventFilters()
            'Unsetup with events
            If [WithEvents] Then
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_CLOSE, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_ADD, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_DELETE, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DATA_UPDATE, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_DEACTIVATE, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_KEY_DOWN, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_LOAD, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_MENU_HILIGHT, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_RESIZE, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_FORM_UNLOAD, FormTypeEx)
                ApplicationAdapter.RemoveEventFilterEx(SAPbouiCOM.BoEventTypes.et_MENU_CLICK, FormTypeEx)
            End If
        End Sub

        ''' <summary>
        ''' Reads the form XML from a B1Forms folder under the temp directory, in a file named after
        ''' Name (Name "Foo" gives Temp\B1Forms\Foo.xml), and puts this instance's UniqueID back in
        ''' place of "{UniqueID}". It returns Nothing when the file does not exist.
        ''' </summary>
        Private Function GetXml() As String
            Dim formFile = String.Format("{0}\B1Forms\{1}.xml", My.Computer.FileSystem.SpecialDirectories.Temp, Name)
            If My.Computer.FileSystem.FileExists(formFile) Then
                Return My.Computer.FileSystem.ReadAllText(formFile, System.Text.Encoding.UTF8).Replace("{UniqueID}", UniqueID)
            End If
            Return Nothing
        End Function

#End Region

#Region "Properties"

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property Cacheable As Boolean
            Set(value As Boolean)
                _Cacheable = value
            End Set
            Get
                Return _Cacheable
            End Get
        End Property

        ''' <summary>
        ''' Together with ApplicationAdapter.KnowledgeBaseBaseURL, a non-empty value makes
        ''' SetupKnowledgeBase add the help icon; it is also the query value in the URL that
        ''' GetKnowledgeBaseUrl builds.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property KnowledgeBaseUID As String

        ''' <summary>
        ''' SetWithEvents connects the event handlers only when this is True, so with False the
        ''' adapter's SBO events are never raised and Modal has no effect.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property [WithEvents]() As Boolean
            Get
                Return _WithEvents
            End Get
            Set(ByVal Value As Boolean)
                _WithEvents = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the placeholder before Show, the live form after it, and Nothing after Dispose.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
            Get
                Return _Form
            End Get
        End Property


        ''' <summary>
        ''' Reads the application from ApplicationAdapter on each call rather than using
        ''' _SBOApplication, so it also works before Show; LocationCenterByDesktop relies on this.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
            Get
                Return ApplicationAdapter.GetApplication()
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property SBOCompany() As SAPbobsCOM.Company
            Get
                Return ApplicationAdapter.GetCompany()
            End Get
        End Property

        ''' <summary>
        ''' This and the other pass-through properties that read _Form throw NullReferenceException
        ''' once Dispose has cleared the field.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property ActiveItem() As String
            Get
                Return _Form.ActiveItem
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Menu() As SAPbouiCOM.Menus
            Get
                Return _Form.Menu
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property LocationCenter As Boolean
            Get
                Return _LocationCenter
            End Get
            Set(value As Boolean)
                _LocationCenter = value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Sub LocationCenterByDesktop()
            If LocationCenter Then
                ' Centres using the UserControl's own Size and takes 130 off the desktop height.
                ' Example: a desktop 900 high and 1600 wide with a 400 by 600 control gives top
                ' (900 - 130 - 400) / 2 = 185 and left (1600 - 600) / 2 = 500.
                Dim centeredTop As Integer = (SBOApplication.Desktop.Height - 130 - (Size.Height)) / 2
                Dim centeredLeft As Integer = (SBOApplication.Desktop.Width - (Size.Width)) / 2
                ' Show calls this while _DesignerForm is still the placeholder, so the Location
                ' setter writes there and LoadProperties then copies Top and Left to the real
                ' form.
                Location = New Point(centeredLeft, centeredTop)
            End If
        End Sub

        ''' <summary>
        ''' Properties that go through _DesignerForm act on the placeholder before Show and on the
        ''' live form after it.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property AutoManaged As Boolean
            Get
                Return _DesignerForm.AutoManaged
            End Get
            Set(ByVal Value As Boolean)
                _DesignerForm.AutoManaged = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property BorderStyle() As SAPbouiCOM.BoFormBorderStyle
            Get
                Return _Form.BorderStyle
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property BusinessObject() As SAPbouiCOM.BusinessObject
            Get
                Return _Form.BusinessObject
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property ChooseFromLists() As SAPbouiCOM.ChooseFromListCollection
            Get
                Return _Form.ChooseFromLists
            End Get
        End Property

        ''' <summary>
        ''' Returns the outer Height, that is _DesignerForm.Height, not the form's own ClientHeight;
        ''' ClientWidth below does the same with Width.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property ClientHeight() As Integer
            Get
                Return Height
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property ClientWidth() As Integer
            Get
                Return Width
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property DataBrowser() As SAPbouiCOM.DataBrowser
            Get
                Return _Form.DataBrowser
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property DataSources() As SAPbouiCOM.DataSource
            Get
                Return _Form.DataSources
            End Get
        End Property

        ''' <summary>
        ''' On a freshly built form, Show overwrites this with "1", its hidden default button.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property DefButton As String
            Get
                Return _DesignerForm.DefButton
            End Get
            Set(ByVal Value As String)
                _DesignerForm.DefButton = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only here; the height is changed through Size.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Height As Integer
            Get
                Return _DesignerForm.Height
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property IsSystem() As Boolean
            Get
                Return _Form.IsSystem
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Items() As SAPbouiCOM.Items
            Get
                Return _Form.Items
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Left() As Integer
            Get
                Return _DesignerForm.Left
            End Get
        End Property

        ''' <summary>
        ''' Only takes effect when WithEvents was True at Show, because the handlers that read it
        ''' are connected only then.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property Modal As Boolean
            Get
                Return _ModalForm
            End Get
            Set(value As Boolean)
                _ModalForm = value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property Mode() As SAPbouiCOM.BoFormMode
            Get
                Return _DesignerForm.Mode
            End Get
            Set(ByVal Value As SAPbouiCOM.BoFormMode)
                _DesignerForm.Mode = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property PaneLevel As Integer
            Get
                Return _DesignerForm.PaneLevel
            End Get
            Set(ByVal Value As Integer)
                _DesignerForm.PaneLevel = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Selected() As Boolean
            Get
                Return _Form.Selected
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Settings() As SAPbouiCOM.FormSettings
            Get
                Return _Form.Settings
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property State As SAPbouiCOM.BoFormStateEnum
            Get
                Return _DesignerForm.State
            End Get
            Set(ByVal Value As SAPbouiCOM.BoFormStateEnum)
                _DesignerForm.State = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property SupportedModes As Integer
            Get
                Return _DesignerForm.SupportedModes
            End Get
            Set(ByVal Value As Integer)
                _DesignerForm.SupportedModes = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property Title() As String
            Get
                Return _DesignerForm.Title
            End Get
            Set(ByVal Value As String)
                _DesignerForm.Title = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Top() As Integer
            Get
                Return _DesignerForm.Top
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property Type() As Integer
            Get
                Return _Form.Type
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property TypeCount() As Integer
            Get
                Return _Form.TypeCount
            End Get
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property TypeEx() As String
            Get
                Return _Form.TypeEx
            End Get
        End Property


        ''' <summary>
        ''' Generated from Name on first read and kept for the life of the instance, including after
        ''' Dispose. Show, GetOpenForm, the cache replace and the event handler all compare against
        ''' this value.
        ''' </summary>
        Public ReadOnly Property UniqueID As String
            Get
                If String.IsNullOrEmpty(_UniqueID) Then
                    _UniqueID = ApplicationAdapter.CreateUniqueIDForm(Name)
                End If
                Return _UniqueID
            End Get
        End Property

        ''' <summary>
        ''' Writes the SBO form and the UserControl together; before Show only the placeholder and
        ''' the control change, and Show carries the value over.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Overloads Property Visible As Boolean
            Get
                Return _DesignerForm.Visible
            End Get
            Set(ByVal Value As Boolean)
                _DesignerForm.Visible = Value
                MyBase.Visible = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets both ClientWidth and Width of the form to the same value, then the control's width.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Overloads Property Width As Integer
            Get
                Return _DesignerForm.Width
            End Get
            Set(ByVal Value As Integer)
                _DesignerForm.ClientWidth = Value
                _DesignerForm.Width = Value
                MyBase.Width = Value
            End Set
        End Property


        ''' <summary>
        ''' The getter returns the UserControl size, not the SBO form's; the setter writes width and
        ''' height to the form's client and outer sizes alike, then to the control.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Overloads Property Size As Size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal Value As Size)
                _DesignerForm.ClientWidth = Value.Width
                _DesignerForm.Width = Value.Width
                MyBase.Width = Value.Width
                _DesignerForm.ClientHeight = Value.Height
                _DesignerForm.Height = Value.Height
                MyBase.Height = Value.Height
                MyBase.Size = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the control's location; the setter writes X to Left and Y to Top on
        ''' both _DesignerForm and the control.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Overloads Property Location As Point
            Get
                Return MyBase.Location
            End Get
            Set(ByVal Value As Point)
                _DesignerForm.Left = Value.X
                MyBase.Left = Value.X
                _DesignerForm.Top = Value.Y
                MyBase.Top = Value.Y
                MyBase.Location = Value
            End Set
        End Property

        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public Property BorderType As Integer
            Get
                Return _BorderType
            End Get
            Set(ByVal value As Integer)
                _BorderType = value
            End Set
        End Property

        ''' <summary>
        ''' Read from SBOForm on every call, unlike FormTypeEx.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property FormType As Integer
            Get
                Return SBOForm.Type
            End Get
        End Property

        ''' <summary>
        ''' Keeps the first value read, from whichever form SBOForm held at that moment; Dispose
        ''' clears it.
        ''' </summary>
        <Category("SBO Form")>
        <Description("Propriedade do SBO Form")>
        Public ReadOnly Property FormTypeEx As String
            Get
                If _FormTypeExAux Is Nothing Then
                    _FormTypeExAux = SBOForm.TypeEx
                End If
                Return _FormTypeExAux
            End Get
        End Property

#End Region

#Region "Events declarations"

        ''' <summary>
        ''' These events are raised only by the item event handler, so only when WithEvents was True
        ''' at Show and only for events whose FormUID equals this UniqueID.
        ''' </summary>
        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_ACTIVATE As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_CLOSE As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_DATA_ADD As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_DATA_DELETE As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_DATA_LOAD As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_DATA_UPDATE As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_DEACTIVATE As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_KEY_DOWN As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_LOAD As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_MENU_HILIGHT As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_RESIZE As ApplicationAdapter.SBOItemEvent

        <Category("SBO Event")>
        <Description("Evento do SBO Form")>
        Public Event et_FORM_UNLOAD As ApplicationAdapter.SBOItemEvent

#End Region


#Region "Form implementation"

        ''' <summary>
        ''' Receives item events for every form in the application. Events for this form are
        ''' re-raised as the matching adapter event. While Modal is True, events for any other form
        ''' are cancelled by selecting this form and setting BubbleEvent to False. Exceptions are
        ''' shown in an application message box and are not passed back to the SBO client.
        ''' </summary>
        Private Sub _SBOApplicationWithEvents_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent
            Try
                ' Dispose clears the form fields, so any event that still arrives afterwards must
                ' do nothing.
                If _Disposed Then Exit Sub
                If SBOForm Is Nothing Then
                    Return
                End If
                If FormUID = UniqueID Then
                    Select Case pVal.EventType
                        Case SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE
                            RaiseEvent et_FORM_ACTIVATE(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_CLOSE
                            RaiseEvent et_FORM_CLOSE(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_DATA_ADD
                            RaiseEvent et_FORM_DATA_ADD(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_DATA_DELETE
                            RaiseEvent et_FORM_DATA_DELETE(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD
                            RaiseEvent et_FORM_DATA_LOAD(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_DATA_UPDATE
                            RaiseEvent et_FORM_DATA_UPDATE(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_DEACTIVATE
                            RaiseEvent et_FORM_DEACTIVATE(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_KEY_DOWN
                            RaiseEvent et_FORM_KEY_DOWN(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_LOAD
                            RaiseEvent et_FORM_LOAD(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_MENU_HILIGHT
                            RaiseEvent et_FORM_MENU_HILIGHT(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_RESIZE
                            RaiseEvent et_FORM_RESIZE(FormUID, pVal, BubbleEvent)
                        Case SAPbouiCOM.BoEventTypes.et_FORM_UNLOAD
                            RaiseEvent et_FORM_UNLOAD(FormUID, pVal, BubbleEvent)
                            'Recycler
                            ApplicationAdapter.RegisterToRecycle(FormUID)
                        ' Only a click that SBO reports as completed (ActionSuccess) on the
                        ' knowledge base picture raises et_KNOWLEDGE_BASE_OPEN with the built URL.
                        Case SAPbouiCOM.BoEventTypes.et_CLICK
                            If pVal.ActionSuccess Then
                                If pVal.ItemUID = _KnowledgeBaseButtonUID Then
                                    RaiseEvent et_KNOWLEDGE_BASE_OPEN(GetKnowledgeBaseUrl())
                                End If
                            End If
                    End Select
                Else
                    ' The UniqueID test repeats the outer condition; any event from another form
                    ' is blocked while modal.
                    If _ModalForm AndAlso FormUID <> UniqueID Then
                        SBOForm.Select()
                        BubbleEvent = False
                    End If
                End If
            Catch ex As Exception
                ' Errors from subscribers land here too, since RaiseEvent runs them synchronously
                ' inside this Try.
                ApplicationAdapter.GetApplication.MessageBox(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' While Modal is True every menu event is cancelled, whichever form it comes from, this
        ''' one included.
        ''' </summary>
        Private Sub _SBOApplicationWithEvents_MenuEvent(ByRef pVal As SAPbouiCOM.MenuEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.MenuEvent
            If _ModalForm Then
                BubbleEvent = False
            End If
        End Sub


#End Region

#Region "Not Supported Properties"

        ''' <summary>
        ''' These shadow UserControl members with read-only versions that are hidden from the
        ''' property grid and flagged Obsolete, so code typed as FormAdapter gets a warning and no
        ''' setter, while code holding the base control type still reaches the original property.
        ''' </summary>
        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AccessibleDescription As String
            Get
                Return MyBase.AccessibleDescription
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AccessibleName As String
            Get
                Return MyBase.AccessibleName
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AccessibleRole As String
            Get
                Return MyBase.AccessibleRole
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property CausesValidation As Boolean
            Get
                Return MyBase.CausesValidation
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Tag As Object
            Get
                Return MyBase.Tag
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property DataBindings As ControlBindingsCollection
            Get
                Return MyBase.DataBindings
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoScaleMode As AutoScaleMode
            Get
                Return MyBase.AutoScaleMode
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoScroll As Boolean
            Get
                Return MyBase.AutoScroll
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoScrollMargin As Size
            Get
                Return MyBase.AutoScrollMargin
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoScrollMinSize As Size
            Get
                Return MyBase.AutoScrollMinSize
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoSize As Boolean
            Get
                Return MyBase.AutoSize
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoSizeMode As AutoSizeMode
            Get
                Return MyBase.AutoSizeMode
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Margin As Padding
            Get
                Return MyBase.Margin
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property MaximumSize As Size
            Get
                Return MyBase.MaximumSize
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property MinimumSize As Size
            Get
                Return MyBase.MinimumSize
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Padding As Padding
            Get
                Return MyBase.Padding
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AutoValidate As AutoValidate
            Get
                Return MyBase.AutoValidate
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property ContextMenuStrip As ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property DoubleBuffered As Boolean
            Get
                Return MyBase.DoubleBuffered
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Enabled As Boolean
            Get
                Return MyBase.Enabled
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property ImeMode As ImeMode
            Get
                Return MyBase.ImeMode
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property BackgroundImage As Image
            Get
                Return MyBase.BackgroundImage
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property BackgroundImageLayout As ImageLayout
            Get
                Return MyBase.BackgroundImageLayout
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Cursor As Cursor
            Get
                Return MyBase.Cursor
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Font As Font
            Get
                Return MyBase.Font
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property ForeColor As Color
            Get
                Return MyBase.ForeColor
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property RightToLeft As RightToLeft
            Get
                Return MyBase.RightToLeft
            End Get
        End Property

        <Browsable(False)>
        <Localizable(False)>
        <Obsolete("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property UseWaitCursor As Boolean
            Get
                Return MyBase.UseWaitCursor
            End Get
        End Property

#End Region

#Region "Knowledge base"

        ''' <summary>
        ''' Raised with the URL from GetKnowledgeBaseUrl; the adapter itself does not open it.
        ''' </summary>
        Public Event et_KNOWLEDGE_BASE_OPEN(Url As String)

        ''' <summary>
        ''' Does nothing unless both the base URL and KnowledgeBaseUID are non-empty. An existing
        ''' item with the button UID is reused. Items.Item throws when that item is absent, and the
        ''' Catch then creates a 20 by 20 picture item 3 pixels from the top.
        ''' </summary>
        Public Sub SetupKnowledgeBase()
            If String.IsNullOrEmpty(ApplicationAdapter.KnowledgeBaseBaseURL) OrElse String.IsNullOrEmpty(KnowledgeBaseUID) Then Return
            Try
                _KnowledgeBaseButton = SBOForm.Items.Item(_KnowledgeBaseButtonUID)
            Catch ex As Exception
                _KnowledgeBaseButton = SBOForm.Items.Add(_KnowledgeBaseButtonUID, SAPbouiCOM.BoFormItemTypes.it_PICTURE)
                _KnowledgeBaseButton.Height = 20
                _KnowledgeBaseButton.Width = 20
                _KnowledgeBaseButton.Top = 3
                ' Width is _DesignerForm.Width, and Show calls this before the swap, so it is the
                ' placeholder's width: 600 gives Left 562.
                _KnowledgeBaseButton.Left = Width - 38
                Dim MyPictBox As SAPbouiCOM.IPictureBox = _KnowledgeBaseButton.Specific
                ' Errors while writing or loading the icon are not caught here and reach the
                ' caller; inside Show that disposes the adapter.
                MyPictBox.Picture = GetKnowledgeBaseIconFileName()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the embedded icon next to the application the first time and reuses that file
        ''' afterwards, since the picture item is given a file path.
        ''' </summary>
        Private Function GetKnowledgeBaseIconFileName() As String
            Dim imageFile = String.Format("{0}\KnowledgeBase.png", My.Application.Info.DirectoryPath)
            If Not My.Computer.FileSystem.FileExists(imageFile) Then
                My.Resources.KnowledgeBase.Save(imageFile)
            End If
            Return imageFile
        End Function


        Private Function GetKnowledgeBaseUrl() As String
            ' Joins the base URL and the UID as base/?KnowledgeBaseUID=UID: "B" and "X" give
            ' "B/?KnowledgeBaseUID=X". The UID is inserted as is.
            Return String.Format("{0}/?KnowledgeBaseUID={1}", ApplicationAdapter.KnowledgeBaseBaseURL, KnowledgeBaseUID)
        End Function

        ''' <summary>
        ''' Opens the progress bar on first use and updates it on every call; if the user closed the
        ''' bar in between, the old one is released first and a fresh one is shown. DoEvents lets
        ''' the window repaint while the caller keeps the UI thread busy. On any failure the bar
        ''' reference is dropped and the step numbers go to the status bar, so the next call tries a
        ''' new bar.
        ''' </summary>
        Public Sub SetProgressBarMsg(ByVal Msg As String, Optional ByVal ProgressBarCurrentValue As Integer = 0, Optional ByVal MaxValue As Decimal = 100)
            If _EnforceClose Then
                CloseProgressBar()
            End If
            _EnforceClose = False
            Try
                If (_ProgressBar Is Nothing) Then
                    _ProgressBar = New Global.B1.Forms.Forms.ProgressBar
                    AddHandler _ProgressBar.OnCloseEvent, AddressOf Me.EnforceClose
                    _ProgressBar.Show()
                End If
                ' The current value and maximum go straight to the bar; with the defaults,
                ' SetProgressBarMsg("x") shows step 0 of 100.
                _ProgressBar.SetMsg(Msg, ProgressBarCurrentValue, MaxValue)
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                _ProgressBar = Nothing
                Dim errorMsg As String = String.Format("Ocorreu um erro ao abrir a tela de geração de passos. " &
                        "Aguarde até o término da geração dos passos. " &
                        "{0} de {1} ", ProgressBarCurrentValue, MaxValue)
                ApplicationAdapter.GetApplication.SetStatusBarMessage(errorMsg, SAPbouiCOM.BoMessageTime.bmt_Medium, False)
            End Try
        End Sub

        ''' <summary>
        ''' Closes the bar's SBO form if there is one, ignoring any error from Close, and always
        ''' drops the reference so the next message opens a new bar.
        ''' </summary>
        Public Sub CloseProgressBar()
            If Not _ProgressBar Is Nothing Then
                Try
                    If Not _ProgressBar.SBOForm Is Nothing Then
                        _ProgressBar.SBOForm.Close()
                    End If
                Catch
                End Try
                _ProgressBar = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Only records the close; the bar is discarded on the next SetProgressBarMsg call.
        ''' </summary>
        Private Sub EnforceClose()
            _EnforceClose = True
        End Sub

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Runs once; later calls return at once. FormCount is decremented only when disposing is
        ''' True and Show counted the form.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Check to see if Dispose has already been called.
            If _Disposed Then Exit Sub

            ' The exit is postponed until after MyBase.Dispose, so the control is released first.
            Dim forceApplicationExit As Boolean = False

            ' If disposing equals true, dispose all managed
            ' and unmanaged resources.
            If (disposing) Then
                'Remove Event Filters
                RemoveEventFilters()
                'Dispose managed resources.
                _SBOApplicationWithEvents = Nothing
                ' The event filters are removed above while _Form and _FormTypeExAux are still
                ' set, since RemoveEventFilters reads FormTypeEx. Clearing
                ' _SBOApplicationWithEvents disconnects the Handles methods.
                _KnowledgeBaseButton = Nothing
                _DesignerForm = Nothing
                _Form = Nothing
                _ModalForm = False
                ' Also closes any progress bar form this adapter opened.
                CloseProgressBar()
                _SBOApplication = Nothing
                _FormTypeExAux = Nothing
                'Decrement form count
                If _Counted Then ApplicationAdapter.FormCount = ApplicationAdapter.FormCount - 1
                'Close application if necessary
                If ApplicationAdapter.ExitApplicationAllFormsClosed Then
                    'Try to close application
                    If ApplicationAdapter.FormCount <= 0 Then
                        ' Checked whether or not this form was counted, so when the flag is set
                        ' and the count is already 0, a failed Show that disposes itself also
                        ' exits the application.
                        forceApplicationExit = True
                    End If
                End If
            End If

            ' Note that this is not thread safe.
            _Disposed = True

            'Call base class
            MyBase.Dispose(disposing)

            If forceApplicationExit Then
                'Close application smoothly 
                System.Windows.Forms.Application.Exit()
            End If

        End Sub

        ''' <summary>
        ''' Runs the full managed cleanup and is what Show calls on failure; SuppressFinalize skips
        ''' finalization because the cleanup is already done.
        ''' </summary>
        Public Overloads Sub Dispose()
            'For enyone contructing an instance of this class by mistake ignoring the Recycle Mode
            ' Do not change this code.  Put cleanup code in Dispose(disposing) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
