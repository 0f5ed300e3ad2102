' Maps a column name to a property name together with the origin of that property. It raises
' PropertyChanged only when a setter receives a value that differs from the current one.
' RaisePropertyChanged takes the event's property name from a lambda, so the name follows any
' rename of the property.
Imports System.ComponentModel
''' <summary> PropertyToColumn </summary>
Public Class PropertyToColumn
    Implements INotifyPropertyChanged

#Region "Construction"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the fields directly, so construction raises no PropertyChanged.
    ''' </summary>
    Public Sub New(columnName As String, [property] As String)
        _columnName = columnName
        _property = [property]
        _origin = OriginEnum.ThisElement
    End Sub
#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Reads the member name from the lambda body. For example, Function() ColumnName gives
    ''' "ColumnName". A body that is not a member access raises nothing.
    ''' </summary>
    Private Sub RaisePropertyChanged(Of T)(propertyName As System.Linq.Expressions.Expression(Of System.Func(Of T)))
        Dim memberExpression = TryCast(propertyName.Body, System.Linq.Expressions.MemberExpression)

        If memberExpression IsNot Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(memberExpression.Member.Name))
        End If
    End Sub
#End Region

#Region "Properties"
    Private _columnName As String = ""
    Public Property ColumnName As String
        Get
            Return _columnName
        End Get

        Set(value As String)
            ' The comparison is ordinal and case-sensitive, and Nothing differs from "". Changing
            ' "A" to "a", or "" to Nothing, raises the event.
            If Not String.Equals(value, _columnName) Then
                _columnName = value
                RaisePropertyChanged(Function() ColumnName)
            End If
        End Set
    End Property

    Private _property As String = ""
    Public Property [Property] As String
        Get
            Return _property
        End Get

        Set(value As String)
            If Not String.Equals(value, _property) Then
                _property = value
                RaisePropertyChanged(Function() [Property])
            End If
        End Set
    End Property

    ''' <summary>
    ''' Aliases share values: FileProperty and Standard are 0, AssociationProperty is 1,
    ''' ModelProperty is 2, and ConfigurationProperty is 3. Switching between names with the same
    ''' value raises no event.
    ''' </summary>
    Public Enum OriginEnum
        ThisElement = 0
        FileProperty = ThisElement
        Standard = ThisElement
        MainElement = 1
        AssociationProperty = MainElement
        Model3D = 2
        ModelProperty = Model3D
        ParentModel3D = 3
        ConfigurationProperty = ParentModel3D
        StandardCalculated = 4
        Calculated = 5
    End Enum
    Private _origin As OriginEnum = OriginEnum.ThisElement
    ''' <summary>Measure the origin of this property</summary>
    Public Property Origin As OriginEnum
        Get
            Return _origin
        End Get

        Set(value As OriginEnum)
            If Not value.Equals(_origin) Then
                _origin = value
                RaisePropertyChanged(Function() Origin)
            End If
        End Set
    End Property


#End Region

End Class
