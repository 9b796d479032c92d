' Base class for view models. It raises PropertyChanged with a property name read from a lambda,
' and it tracks whether any field changed while watching is on. SetField is the setter path that
' assigns the value, notifies, and sets HasPropertiesChanged. SetWatchingChangesOn pushes the same
' watching state down to child models held in ObservableCollection properties.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Linq.Expressions

Namespace MVVM.Models
    Public Class ModelBase
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub OnPropertyChanged(Of T)(SelectorExpression As Expression(Of Func(Of T)))
            If SelectorExpression Is Nothing Then Throw New ArgumentNullException("selectorExpression")
            ' Expects a member access such as Function() Name, whose member name "Name" becomes
            ' the event's property name; any other body is rejected.
            Dim body = TryCast(SelectorExpression.Body, MemberExpression)
            If body Is Nothing Then Throw New ArgumentException("The body must be a member expression")
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(body.Member.Name))
        End Sub

        Public Property HasPropertiesChanged As Boolean = False

        Private _WatchingChanges As Boolean = False
        Protected Function SetField(Of T)(ByRef Field As T, Value As T, selectorExpression As Expression(Of Func(Of T))) As Boolean
            ' Returns False and raises nothing when the default equality comparer finds the value
            ' unchanged.
            If EqualityComparer(Of T).Default.Equals(Field, Value) Then
                Return False
            End If
            Field = Value
            OnPropertyChanged(selectorExpression)
            ' Once set, the flag stays True until watching is switched off.
            If _WatchingChanges AndAlso Not HasPropertiesChanged Then
                HasPropertiesChanged = True
            End If
            Return True

        End Function

        Public Sub SetWatchingChangesOn(Value As Boolean)
            ' Switching watching off resets the flag; switching it on keeps an earlier True.
            If Not Value Then HasPropertiesChanged = False
            _WatchingChanges = Value
            InvokeObservableCollectionsChildren(Value)
        End Sub

        Private Sub InvokeObservableCollectionsChildren(Value As Boolean)
            Dim properties = Me.GetType.GetProperties
            ' Only properties typed ObservableCollection(Of X), where X's direct base class is
            ' ModelBase, qualify; models derived further down are skipped.
            Dim collectionProperties = properties.Where(Function(pro) pro.PropertyType.IsGenericType AndAlso pro.PropertyType.GetGenericTypeDefinition Is GetType(ObjectModel.ObservableCollection(Of )) AndAlso pro.PropertyType.GetGenericArguments.FirstOrDefault.BaseType Is GetType(ModelBase))
            If collectionProperties IsNot Nothing AndAlso collectionProperties.Count > 0 Then
                For Each pi As System.Reflection.PropertyInfo In collectionProperties
                    Dim collection As Object = pi.GetValue(Me, Nothing)
                    ' Count and the enumeration on this Object rely on late binding.
                    If collection IsNot Nothing AndAlso collection.Count > 0 Then
                        For Each element As Object In collection
                            Dim childModel As ModelBase = TryCast(element, ModelBase)
                            If childModel IsNot Nothing Then
                                childModel.SetWatchingChangesOn(Value)
                            End If
                        Next
                    End If
                Next
            End If
        End Sub

    End Class
End Namespace
