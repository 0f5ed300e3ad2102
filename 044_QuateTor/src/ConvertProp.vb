''' <summary>
''' Converts a value to a target property type, returning Nothing for a null type, null or DBNull
''' input.
''' </summary>
Module ConvertProp
    Public Function ConvertToPropType(ByVal value As Object, ByVal type As Type) As Object
        Dim result As Object = Nothing
        If Not type Is Nothing Then
            Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
            ' Nullable(Of T) and every reference type accept null; plain value types do not.
            Dim isNullable As Boolean = Not underlyingType Is Nothing OrElse Not type.IsValueType
            If underlyingType Is Nothing Then underlyingType = type
            If value Is Nothing AndAlso Not isNullable Then Throw New Exception("Cant attrib null on non nullable. ")
            ' Targets the underlying type, so "5" with Integer? becomes Integer 5.
            result = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, underlyingType))
        End If
        Return result
    End Function
End Module
