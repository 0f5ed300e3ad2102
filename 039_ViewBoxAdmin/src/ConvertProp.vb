' Copied from 044_QuateTor/src/ConvertProp.vb: converts a property grid value to the property's type
' (CustomPropertyGrid's CustomProperty).
Module ConvertProp
    Public Function ConvertToPropType(ByVal value As Object, ByVal type As Type) As Object
        Dim result As Object = Nothing
        If Not type Is Nothing Then
            ' ChangeType cannot target Nullable(Of T), so Integer? is converted as Integer.
            Dim resty As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable As Boolean = Not resty Is Nothing
            If resty Is Nothing Then resty = type
            ' DBNull passes this check and yields Nothing, even for non-nullable types.
            If value Is Nothing AndAlso Not isNullable Then Throw New Exception("Cant attrib null on non nullable. ")
            result = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, resty))
        End If
        Return result
    End Function
End Module
