' Declares the attribute that marks a model property as a data table and grid column, carrying its
' field type, width, format pattern, grid presentation and position.
Namespace MVVM.Models
    Public Class ControlMap
        Inherits Attribute

        ''' <summary>
        ''' The defaults give an editable, visible text column 254 characters wide, and FieldType
        ''' stays empty, so the adapter infers the field type.
        ''' </summary>
        Public Sub New()
            Size = 254
            ColumnType = SAPbouiCOM.BoGridColumnType.gct_EditText
            ColumnEditable = True
            ColumnVisible = True
        End Sub
        ''' <summary>
        ''' An attribute argument can't be Nullable, so FieldType is given here.
        ''' </summary>
        Public Sub New(FieldType As SAPbouiCOM.BoFieldsType)
            Me.New()
            Me.FieldType = FieldType
        End Sub
        Public Property FieldType As Nullable(Of SAPbouiCOM.BoFieldsType)
        Public Property Size As Integer

        Public Property FormatPattern As String

        Public Property ColumnType As SAPbouiCOM.BoGridColumnType

        Public Property ColumnDescription As String
        Public Property ColumnEditable As Boolean
        Public Property ColumnVisible As Boolean
        Public Property ColumnValidValuesHandler As Type
        Public Property Order As Integer
    End Class
End Namespace
