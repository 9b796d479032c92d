Namespace Adapters

    ''' <summary>
    ''' What every adapter of the add-on shares: the one connection to the client, the layouts of
    ''' cached forms, the objects to dispose when a form unloads, the event filters handed to the
    ''' client and the count of open forms.
    ''' </summary>
    Public Class ApplicationAdapter

        ''' <summary>
        ''' The type of every adapter event: the client's item event, passed on as it came.
        ''' </summary>
        Public Delegate Sub SBOItemEvent(FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)

        ''' <summary>
        ''' A form's layout as XML, kept per control name and namespace for the version that made it.
        ''' </summary>
        Public Class FormCacheItem
            Public Property Name As String
            Public Property [Namespace] As String
            Public Property Version As String
            Public Property Xml As String
        End Class

        Private Shared _Application As SAPbouiCOM.Application
        Private Shared ReadOnly _Cache As New List(Of FormCacheItem)
        Private Shared ReadOnly _Recycle As New Dictionary(Of String, List(Of Object))
        ''' <summary>
        ''' One entry per adapter that asked, so a form type stays in a filter until the last of its
        ''' forms takes it off.
        ''' </summary>
        Private Shared ReadOnly _Filters As New Dictionary(Of SAPbouiCOM.BoEventTypes, List(Of String))
        Private Shared _LastFormNumber As Integer

        Public Shared Property FormCount As Integer
        ''' <summary>
        ''' Set by the add-on: the message loop ends when the last counted form is disposed.
        ''' </summary>
        Public Shared Property ExitApplicationAllFormsClosed As Boolean
        ''' <summary>
        ''' Set by the add-on: the base address of the help pages that forms with a
        ''' KnowledgeBaseUID open.
        ''' </summary>
        Public Shared Property KnowledgeBaseBaseURL As String

        ''' <summary>
        ''' Connects once, with the connection string that the client passes as the add-on's first
        ''' command-line argument, and keeps that application.
        ''' </summary>
        Public Shared Function GetApplication() As SAPbouiCOM.Application
            If _Application Is Nothing Then
                Dim args = Environment.GetCommandLineArgs()
                Dim guiApi As New SAPbouiCOM.SboGuiApi
                guiApi.Connect(If(args.Length > 1, args(1), String.Empty))
                _Application = guiApi.GetApplication()
            End If
            Return _Application
        End Function

        Public Shared Function GetCompany() As SAPbobsCOM.Company
            Return GetApplication().Company.GetDICompany()
        End Function

        ''' <summary>
        ''' The form's item with this id, or Nothing when the form has none.
        ''' </summary>
        Public Shared Function GetItem(Form As SAPbouiCOM.IForm, UID As String) As Object
            Try
                Return Form.Items.Item(UID)
            Catch
                Return Nothing
            End Try
        End Function

        Public Shared Function GetFormFromCache(Name As String, [Namespace] As String) As FormCacheItem
            Dim version = My.Application.Info.Version.ToString
            Return _Cache.FirstOrDefault(Function(c) c.Name = Name AndAlso c.Namespace = [Namespace] AndAlso c.Version = version)
        End Function

        Public Shared Sub AddFormToCache(Item As FormCacheItem)
            _Cache.RemoveAll(Function(c) c.Name = Item.Name AndAlso c.Namespace = Item.Namespace)
            _Cache.Add(Item)
        End Sub

        ''' <summary>
        ''' Name plus a number that this add-on has not given before, so no open form has it.
        ''' </summary>
        Public Shared Function CreateUniqueIDForm(Name As String) As String
            _LastFormNumber += 1
            Return String.Format("{0}_{1}", Name, _LastFormNumber)
        End Function

        Public Shared Sub RegisterToRecycle(Obj As Object, FormUID As String)
            If Not _Recycle.ContainsKey(FormUID) Then _Recycle.Add(FormUID, New List(Of Object))
            _Recycle(FormUID).Add(Obj)
        End Sub

        ''' <summary>
        ''' Called when the client unloads the form: disposes what was registered for it, in the
        ''' order it came, and forgets it. Dispose is late bound, so each adapter's own Dispose runs.
        ''' </summary>
        Public Shared Sub RegisterToRecycle(FormUID As String)
            Dim objs As List(Of Object) = Nothing
            If _Recycle.TryGetValue(FormUID, objs) Then
                _Recycle.Remove(FormUID)
                For Each obj As Object In objs
                    obj.Dispose()
                Next
            End If
        End Sub

        Public Shared Sub SetEventFilterEx(EventType As SAPbouiCOM.BoEventTypes, FormTypeEx As String)
            If Not _Filters.ContainsKey(EventType) Then _Filters.Add(EventType, New List(Of String))
            _Filters(EventType).Add(FormTypeEx)
            SetFilters()
        End Sub

        Public Shared Sub RemoveEventFilterEx(EventType As SAPbouiCOM.BoEventTypes, FormTypeEx As String)
            If _Filters.ContainsKey(EventType) AndAlso _Filters(EventType).Remove(FormTypeEx) Then
                If _Filters(EventType).Count = 0 Then _Filters.Remove(EventType)
                SetFilters()
            End If
        End Sub

        ''' <summary>
        ''' Hands every filter to the client; an event type with no form type left has no filter.
        ''' </summary>
        Private Shared Sub SetFilters()
            Dim filters As New SAPbouiCOM.EventFilters
            For Each entry In _Filters
                Dim filter = filters.Add(entry.Key)
                For Each formType In entry.Value.Distinct
                    filter.AddEx(formType)
                Next
            Next
            GetApplication().SetFilter(filters)
        End Sub

    End Class

End Namespace
