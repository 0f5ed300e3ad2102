' Builds SQL Server connection strings and uses reflection to copy text values from data rows into
' object properties, using alias sets that map property names to column names.
' FillElementFromDataRow walks the writable properties of an object and looks each one up in the
' metadata alias set, then in the parent-child one. It converts the text to an enum, a string list
' or a simple type through ConvertToPropType, and can descend into child objects.
' PropertiesOfClass walks a type in a similar way to list the leaf property names, flattening
' nested classes and collection element types without duplicates.
Imports System.Data.SqlClient
Module basFunction
    Function BuildConnectionString(
        ByVal server As String,
        ByVal database As String,
        ByVal user As String,
        ByVal password As String,
        ByVal integratedSecurity As Boolean) As String
        ' The empty Catch swallows every failure, so callers get an empty string instead of an
        ' exception.
        Dim result As String = ""
        Try
            Dim scsb As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()
            scsb.PersistSecurityInfo = True
            scsb.IntegratedSecurity = integratedSecurity
            ' With integrated security the user and password stay unset, so the string carries
            ' only the Windows login.
            If integratedSecurity = False Then
                scsb.UserID = user
                scsb.Password = password
            End If
            scsb.InitialCatalog = database
            scsb.DataSource = server
            scsb.ConnectTimeout = 15
            ' MultipleActiveResultSets lets several open readers share one connection.
            scsb.MultipleActiveResultSets = True
            result = scsb.ConnectionString
            scsb = Nothing
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Fills the element in place and returns nothing; properties with no matching column or an
    ''' empty value keep their current content.
    ''' </summary>
    Friend Sub FillElementFromDataRow(Of T)(element As T, rowMetaData As DataRow, aliasMetaData As AliasSetsUtil.AliasSet,
                                            rowParentChild As DataRow, aliasParentChild As AliasSetsUtil.AliasSet,
                                            traverseSubClasses As Boolean)
        Dim props = element.GetType().GetProperties()
        For Each pi As Reflection.PropertyInfo In props
            If pi.CanWrite Then
                Dim value As String = String.Empty
                ' The metadata alias wins: the parent-child row is read only for names absent from
                ' the metadata set, and only when both the row and its set are given.
                If aliasMetaData IsNot Nothing AndAlso aliasMetaData.Contains(pi.Name) Then
                    Dim columnName As String = aliasMetaData.Attribute(pi.Name)
                    If rowMetaData.Table.Columns.Contains(columnName) Then
                        ' A DBNull cell turns into an empty string here, so null columns are
                        ' handled like missing ones.
                        value = rowMetaData(columnName).ToString()
                    End If
                ElseIf aliasParentChild IsNot Nothing AndAlso rowParentChild IsNot Nothing AndAlso aliasParentChild.Contains(pi.Name) Then
                    Dim columnName As String = aliasParentChild.Attribute(pi.Name)
                    If rowParentChild.Table.Columns.Contains(columnName) Then
                        value = rowParentChild(columnName).ToString()
                    End If
                End If
                If Not String.IsNullOrEmpty(value) Then
                    If pi.PropertyType.IsEnum Then
                        ' The enum parse ignores case, so "red" matches a member Red; text naming
                        ' no member throws.
                        pi.SetValue(element, CType([Enum].Parse(pi.PropertyType.UnderlyingSystemType, value, True), [Enum]))
                    ElseIf pi.PropertyType.GetInterfaces().Contains(GetType(Collections.ICollection)) Then
                        If Not String.IsNullOrEmpty(value) Then
                            Dim oCollection = pi.GetValue(element)
                            Dim classType = pi.PropertyType.GetGenericArguments(0)
                            If classType Is GetType(String) Then
                                ' Only collections of String are filled, split on single spaces:
                                ' "a  b " trims to "a  b" and yields a and b, skipping the empty
                                ' piece. Items are appended to an existing collection, and a new
                                ' List(Of String) is made if it is Nothing.
                                Dim values() As String = Split(value.Trim(), " ")
                                For Each subValue In values
                                    If oCollection Is Nothing Then
                                        oCollection = New List(Of String)
                                    End If
                                    If Not String.IsNullOrEmpty(subValue.Trim()) Then
                                        oCollection.Add(subValue)
                                    End If
                                Next
                            End If
                            If Not oCollection Is Nothing Then
                                pi.SetValue(element, oCollection)
                            End If
                        End If
                    Else
                        ' Other types go through ConvertToPropType with the invariant culture, so
                        ' "1.5" parses the same under any thread culture.
                        If Not String.IsNullOrEmpty(value) Then pi.SetValue(element, ConvertToPropType(value, pi.PropertyType))
                    End If
                ElseIf traverseSubClasses AndAlso Not pi.PropertyType.GetInterfaces().Contains(GetType(Collections.ICollection)) Then
                    If pi.PropertyType.BaseType Is GetType(Object) Then
                        Dim classChild = pi.GetValue(element)

                        If classChild IsNot Nothing Then
                            FillElementFromDataRow(classChild, rowMetaData, aliasMetaData, rowParentChild, aliasParentChild, traverseSubClasses)
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Nullable types are unwrapped first: for Integer? the text "42" becomes 42, and Nothing or
    ''' DBNull gives Nothing. Nothing for any non-Nullable type, reference types included, throws.
    ''' </summary>
    Private Function ConvertToPropType(ByVal value As Object, ByVal type As Type) As Object
        Dim result As Object
        If type Is Nothing Then
            result = Nothing
        Else
            Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullableType As Boolean = underlyingType IsNot Nothing
            If underlyingType Is Nothing Then
                underlyingType = type
            End If
            If value IsNot Nothing OrElse isNullableType Then
                If value Is Nothing OrElse Convert.IsDBNull(value) Then
                    result = Nothing
                Else
                    result = Convert.ChangeType(value, underlyingType, System.Globalization.CultureInfo.InvariantCulture)
                End If
            Else
                Throw New Exception("Can't attrib null on non nullable. ")
            End If
        End If
        Return result
    End Function
    Friend Function PropertiesOfClass(ByVal classType As Type, traverseSubClasses As Boolean) As List(Of String)
        Dim result As New List(Of String)
        Dim properties = classType.GetProperties()
        For Each pi As Reflection.PropertyInfo In properties
            If pi.CanWrite Then
                ' Types outside the System namespace that are neither enums nor collections add
                ' their own properties only when traverseSubClasses is set; otherwise they add
                ' nothing.
                If Not pi.PropertyType.IsEnum AndAlso Not pi.PropertyType.GetInterfaces.Contains(GetType(Collections.ICollection)) AndAlso Not pi.PropertyType.FullName.StartsWith("System.") Then
                    If traverseSubClasses Then
                        Dim childClasses = PropertiesOfClass(pi.PropertyType, traverseSubClasses)
                        For Each child In childClasses
                            If Not result.Contains(child, StringComparer.OrdinalIgnoreCase) Then
                                result.Add(child)
                            End If
                        Next
                    End If
                ElseIf pi.PropertyType.IsEnum Then
                    If Not result.Contains(pi.Name, StringComparer.OrdinalIgnoreCase) Then
                        result.Add(pi.Name)
                    End If
                ElseIf pi.PropertyType.GetInterfaces.Contains(GetType(Collections.ICollection)) Then
                    Try
                        ' Collections add their element type's properties whatever
                        ' traverseSubClasses says. A non-generic collection throws here, and the
                        ' empty Catch skips it.
                        Dim genericType = pi.PropertyType.GetGenericArguments(0)
                        If genericType IsNot Nothing Then
                            Dim childClasses = PropertiesOfClass(genericType, traverseSubClasses)
                            For Each child In childClasses
                                If Not result.Contains(child, StringComparer.OrdinalIgnoreCase) Then
                                    result.Add(child)
                                End If
                            Next
                        End If
                    Catch
                    End Try
                Else
                    ' Remaining System types such as String or Integer add their own name. The
                    ' case-insensitive check keeps one entry when nested classes share a name.
                    If Not result.Contains(pi.Name, StringComparer.OrdinalIgnoreCase) Then
                        result.Add(pi.Name)
                    End If
                End If
            End If
        Next
        Return result
    End Function
End Module
