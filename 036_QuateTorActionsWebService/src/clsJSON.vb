' Wraps one Newtonsoft JToken document, built from text or as an empty object, and edits or reads
' it by path. Most members first pick a target token, either with SelectToken on a given path or
' the root, then add an object, array, array item or string property, remove a property, or read a
' value. Reading converts arrays back to .NET values: arrays of scalars become a List(Of Object)
' and arrays of objects become a DataTable, while AddObject turns a DataTable into an array by
' serializing it. Exceptions are rethrown to the caller.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data

Public Class clsJSON
    'JSON content Syntax:
    'https://www.json.org/index.html

    'JObject
    'https://www.newtonsoft.com/json/help/html/t_newtonsoft_json_linq_jobject.htm

    Private moJSONDoc As JToken
    '*******************************************************************************
    'Initializes new JSON with input string
    'Returns: Error/Nothing
    '*******************************************************************************
    Public Sub New(sJSON As String)
        ' Nothing or an empty string yields an empty object; other text must be valid JSON or
        ' JToken.Parse throws, and the root may be an array or scalar if the text is one.
        If Not sJSON Is Nothing AndAlso sJSON <> String.Empty Then
            'Convert String to JSON Document
            moJSONDoc = JToken.Parse(sJSON)
            If moJSONDoc Is Nothing Then Throw New Exception("JSON invalid")
        Else
            'Create new empty JSON Document
            moJSONDoc = New JObject
        End If
    End Sub

    Public Sub New()
        'Create new empty JSON Document
        moJSONDoc = New JObject
    End Sub

    '*******************************************************************************
    'Add new JToken
    'Returns: Added Path
    '*******************************************************************************
    Public Function AddObject(sName As String, Optional sObjectPath As String = "", Optional oValue As Object = Nothing) As String
        ' Adds a new child under the target: a DataTable becomes an array of row objects, a
        ' List(Of Object) an array of strings, and any other value, including Nothing, an empty
        ' object.
        Try
            Dim oJSONObject As JToken
            '**************************************
            'Select objectpath to enter
            If Not sObjectPath Is Nothing AndAlso sObjectPath.Trim <> String.Empty Then
                'Select Object by given path
                oJSONObject = moJSONDoc.SelectToken(sObjectPath)
                ' SelectToken returns Nothing when the path matches no token, so this turns a
                ' missing path into an exception instead of a null target.
                If oJSONObject Is Nothing Then Throw New Exception("JSON Path invalid")
            Else
                'Select root Object
                oJSONObject = moJSONDoc
            End If

            '***************************************
            'add new JArray or JObject

            Dim oValueType As Type = Nothing
            If oValue IsNot Nothing Then oValueType = oValue.GetType

            Dim oNewToken As JToken

            ' Exact type comparison: a DataTable subclass or a List(Of String) does not match and
            ' produces an empty object.
            If oValueType Is GetType(DataTable) Then
                oNewToken = GetJArrayFromDataTable(oValue)
            ElseIf oValueType Is GetType(List(Of Object)) Then
                Dim oJArray As New JArray

                For Each oItem In CType(oValue, List(Of Object))
                    ' Each item goes through ToString, so a list holding 1 and 2 is stored as
                    ' ["1","2"]; a Nothing item fails here.
                    Dim oJToken As JToken = oItem.ToString
                    oJArray.Add(oJToken)
                Next

                oNewToken = oJArray
            Else
                oNewToken = New JObject
            End If

            ' Indexer assignment replaces any existing property of the same name; the target must
            ' be an object, since Newtonsoft's array and value indexers reject a string key.
            oJSONObject(sName) = oNewToken

            ' Path of the new token, for example "a.b" after adding "b" under path "a".
            Return oNewToken.Path
        Catch ex As Exception
            Throw
        End Try
    End Function

    '*******************************************************************************
    'Add new JToken
    'Returns: Added Path
    '*******************************************************************************
    Public Function AddAttribute(sName As String, sValue As String, Optional sObjectPath As String = "") As String
        ' Stores sValue as a JSON string, replacing any property of that name, so "1" is written
        ' as "1" and not as a number.
        Try
            Dim oJSONObject As JToken
            '**************************************
            'Select objectpath to enter
            If Not sObjectPath Is Nothing AndAlso sObjectPath.Trim <> String.Empty Then
                'Select Object by given path
                oJSONObject = moJSONDoc.SelectToken(sObjectPath)
                If oJSONObject Is Nothing Then Throw New Exception("JSON Path invalid")
            Else
                'Select root Object
                oJSONObject = moJSONDoc
            End If

            '***************************************
            'add new Attribute

            Dim oNewJSON As JToken = sValue

            oJSONObject(sName) = oNewJSON

            ' Returns the containing token's path, not the new property's: adding under the root
            ' gives the root path, an empty string.
            Return oJSONObject.Path
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Appends a parsed JSON value to the array property sName, creating the array when the name is
    ''' absent; an existing non-array property raises an ArgumentException.
    ''' </summary>
    Public Function AddArrayItem(sName As String, Optional sObjectPath As String = "", Optional oValue As Object = Nothing) As String
        Dim oJSONObject As JToken

        If Not sObjectPath Is Nothing AndAlso sObjectPath.Trim <> String.Empty Then
            'Select Object by given path
            oJSONObject = moJSONDoc.SelectToken(sObjectPath)
            If oJSONObject Is Nothing Then Throw New Exception("JSON Path invalid")
        Else
            'Select root Object
            oJSONObject = moJSONDoc
        End If

        Dim oJArray As JArray

        Dim oJSONToken As JToken = oJSONObject(sName)
        If Not oJSONToken Is Nothing Then
            If oJSONToken.Type = JTokenType.Array Then
                oJArray = CType(oJSONToken, JArray)
            Else
                Throw New ArgumentException("Given name is not a JArray", NameOf(sName))
            End If
        Else
            oJArray = New JArray
            oJSONObject(sName) = oJArray
        End If

        Dim newObj As JToken
        ' Only string values are parsed, as JSON text; other types and blank strings add nothing,
        ' though a missing array is still created.
        If oValue IsNot Nothing AndAlso TypeOf oValue Is String Then
            Dim json = CType(oValue, String)
            If Not String.IsNullOrWhiteSpace(json) Then
                ' Text such as "{\"id\":1}" is added as an object and "5" as a number; invalid
                ' JSON makes Parse throw after the array may already have been created.
                newObj = JToken.Parse(json)
            End If
        End If

        If newObj IsNot Nothing Then
            oJArray.Add(newObj)
        End If
        Return oJArray.Path
    End Function

    '*******************************************************************************
    'Remove Element of JTokenObject
    'Returns: Error/Nothing
    '*******************************************************************************
    Public Function RemoveElement(sName As String, Optional sObjectPath As String = "") As String
        ' Removes property sName from the target object; a missing name is ignored by
        ' JObject.Remove.
        Try
            Dim oJSONObject As JObject
            '**************************************
            'Select objectpath to enter
            If Not sObjectPath Is Nothing AndAlso sObjectPath <> String.Empty Then
                ' GetJObjectFromPath yields Nothing for an unmatched path or a non-object token,
                ' so Remove below then fails on Nothing.
                oJSONObject = GetJObjectFromPath(sObjectPath)
            Else
                oJSONObject = moJSONDoc
            End If

            '***************************************
            'Remove Element of JTokenObject

            oJSONObject.Remove(sName)

        Catch ex As Exception
            Throw
        End Try
    End Function

    '*******************************************************************************
    'Get Value of given Name
    'Returns: Value of Name
    '*******************************************************************************
    Public Function GetValue(sName As String, Optional sObjectPath As String = "") As Object
        ' Without a path, sName picks a root property; with a path, the path alone selects the
        ' token, yet sName must still be non-empty when that token is a scalar.
        Try
            Dim oJSONObject As JToken
            '**************************************
            'Select objectpath to enter
            If Not sObjectPath Is Nothing AndAlso sObjectPath.Trim <> String.Empty Then
                'Select Object by given path
                oJSONObject = moJSONDoc.SelectToken(sObjectPath)
                If oJSONObject Is Nothing Then Throw New Exception("JSON Path invalid")
            Else
                If sName Is Nothing OrElse sName = String.Empty Then
                    'Select root Object
                    oJSONObject = moJSONDoc
                Else
                    'Select Object by Name
                    oJSONObject = moJSONDoc(sName)
                End If
            End If

            If oJSONObject Is Nothing Then Throw New Exception("Name is invalid")

            '****************************************************
            Select Case oJSONObject.Type
                Case JTokenType.Array
                    Dim oJArray As JArray = CType(oJSONObject, JArray)
                    If oJArray.Count > 0 Then
                        ' The first element decides the conversion: scalars give a list, anything
                        ' else a DataTable, and a later element of a different kind fails the cast
                        ' in the chosen helper.
                        Select Case oJArray.First.GetType
                            Case GetType(JValue)
                                Return GetListFromJArray(oJArray)
                            Case Else
                                Return GetDataTableFromJArray(oJArray)
                        End Select
                    Else
                        ' An empty array returns Nothing, not an empty list or table.
                        Return Nothing
                    End If

                Case JTokenType.Boolean,
                JTokenType.Float,
                JTokenType.Integer,
                JTokenType.String
                    If sName Is Nothing OrElse sName = String.Empty Then
                        Throw New Exception("Name of the Property not set")
                    End If


                    ' Implicit conversion of the selected token to JValue, which these four token
                    ' types satisfy.
                    Dim oValue As JValue = oJSONObject
                    Return oValue.Value

                ' Objects, nulls and values parsed as JTokenType.Date (JToken.Parse turns ISO date
                ' strings into dates by default) all return Nothing.
                Case Else
                    Return Nothing
            End Select

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetJSONString(Optional sPath As String = "") As String
        Try
            ' In Visual Basic, Nothing compares equal to an empty string, so a missing path also
            ' returns the whole document.
            If sPath <> String.Empty Then
                Dim oJSONObject As JObject = GetJObjectFromPath(sPath)

                ' An unmatched path or one selecting an array or scalar yields an empty string
                ' instead of an exception.
                If oJSONObject Is Nothing Then
                    Return String.Empty
                Else
                    Return oJSONObject.ToString
                End If
            Else
                Return moJSONDoc.ToString
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '*******************************************************************************
    'Convert JSON to String
    'Returns: JSON - String
    '*******************************************************************************
    Public Shadows Function ToString() As String
        Try
            ' Shadows, not Overrides: calling ToString through an Object reference runs
            ' Object.ToString instead of this one; this one returns indented JSON text.
            Return moJSONDoc.ToString
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function GetJObjectFromPath(sPath As String) As JObject
        Dim oJSONObject As JObject
        Try
            ' Assigning the JToken to a JObject is a narrowing conversion, so a non-object match
            ' throws here and is reported as Nothing like an invalid path.
            oJSONObject = moJSONDoc.SelectToken(sPath)
        Catch ex As Exception
            Return Nothing
        End Try

        Return oJSONObject
    End Function

    Private Function GetListFromJArray(oJArray As JArray) As List(Of Object)
        Try
            Dim oList As New List(Of Object)
            ' Every element must be a JValue; a nested object or array fails the loop cast.
            For Each oItem As JValue In oJArray
                oList.Add(oItem.Value)
            Next

            Return oList
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Newtonsoft serializes a DataTable as an array with one object per row, keeping DBNull cells
    ''' as null; the text is parsed back so a token can be inserted.
    ''' </summary>
    Private Shared Function GetJArrayFromDataTable(oDataTable As DataTable) As JToken
        Dim oJsonSerializerSettings As New JsonSerializerSettings With {
            .NullValueHandling = NullValueHandling.Include
        }
        Return Newtonsoft.Json.Linq.JToken.Parse(JsonConvert.SerializeObject(
                                                 oDataTable,
                                                 Formatting.Indented,
                                                 oJsonSerializerSettings))
    End Function

    ''' <summary>
    ''' Builds columns from the union of property names in first-seen order, each typed by the first
    ''' non-null value found; every element must be an object.
    ''' </summary>
    Private Shared Function GetDataTableFromJArray(oJArray As JArray) As DataTable
        Dim oDataTable As New DataTable

        For Each oRow As JObject In oJArray.Children
            ' The row is added before its columns are known, so columns created later stay DBNull
            ' in earlier rows.
            Dim oDataRow As DataRow = oDataTable.Rows.Add
            For Each oColumn As JProperty In oRow.Children
                If Not oDataTable.Columns.Contains(oColumn.Name) Then
                    'Determine typ of column
                    Dim iValue As Long
                    Dim oType As Type = GetType(String)

                    If Not oColumn.Value Is Nothing Then
                        Select Case oColumn.Value.Type
                            Case JTokenType.Null
                                ' Continue For here continues the column loop: a null value
                                ' neither creates the column nor sets a cell, so a later non-null
                                ' value decides the column's type.
                                Continue For
                            Case JTokenType.Boolean
                                oType = GetType(Boolean)
                            Case JTokenType.Integer
                                ' Integers beyond Long's range fall back to ULong, for example
                                ' 18446744073709551615.
                                If Long.TryParse(CStr(oColumn.Value), iValue) Then
                                    oType = GetType(Long)
                                Else
                                    oType = GetType(ULong)
                                End If
                            Case JTokenType.Float
                                oType = GetType(Double)
                            Case JTokenType.Date
                                oType = GetType(DateTime)
                            Case Else
                                oType = GetType(String)
                        End Select
                    End If

                    oDataTable.Columns.Add(oColumn.Name, oType)
                End If

                If oColumn.Value.Type <> JTokenType.Null Then
                    oDataRow(oColumn.Name) = oColumn.Value
                End If
            Next
        Next

        ' If no column was ever created, because every value was null or every object empty, a
        ' fresh table is returned without the rows added above.
        If oDataTable.Columns.Count = 0 Then
            Return New DataTable
        Else
            Return oDataTable
        End If

    End Function
End Class
