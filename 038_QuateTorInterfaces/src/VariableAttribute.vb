''' <summary>
''' A property attribute with one Boolean flag, set through the optional constructor argument
''' (default False). It can also be set as a named argument through AllowConstant, which shares the
''' same field.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class VariableAttribute
    Inherits Attribute

    Private _onlyVariable As Boolean

    Public ReadOnly Property OnlyVariable As Boolean
        Get
            Return _onlyVariable
        End Get
    End Property

    ''' <summary>
    ''' The name other versions of this contract give OnlyVariable.
    ''' </summary>
    Public Property AllowConstant As Boolean
        Get
            ' Both properties read _onlyVariable, so setting AllowConstant to True also makes
            ' OnlyVariable return True.
            Return _onlyVariable
        End Get
        Set(ByVal value As Boolean)
            _onlyVariable = value
        End Set
    End Property

    Public Sub New(Optional ByVal onlyVariable As Boolean = False)

        _onlyVariable = onlyVariable

    End Sub

End Class
