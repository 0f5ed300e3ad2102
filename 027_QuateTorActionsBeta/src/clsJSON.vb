' Keeps one Newtonsoft JToken document that every method reads or edits in place. Nodes are
' addressed by JSONPath strings passed to SelectToken, and an empty or missing path means the
' root. The Add methods put a child under a parent node and return a path. GetValue reads back
' scalars, lists or DataTables, while GetJSONString and ToString serialize the document.
' DataTables go in as arrays of objects with string values, and arrays of objects come back as
' DataTables with one column per property name seen.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json.Serialization

Public Class clsJSON

    ''' <summary>
    ''' Root of the document. It starts as an empty object unless JSON text is given, so after
    ''' parsing it may be an array or a scalar. RemoveElement without a path needs it to be an
    ''' object.
    ''' </summary>
    Private moJSONDoc As JToken

    Sub New(sJSON As String)
        If sJSON IsNot Nothing AndAlso sJSON <> String.Empty Then
            ' JToken.Parse throws on malformed text, so bad input fails here rather than later.
            Me.moJSONDoc = JToken.Parse(sJSON)
            If Me.moJSONDoc Is Nothing Then Throw New Exception("JSON invalid")
        Else
            Me.moJSONDoc = New JObject()
        End If
    End Sub

    Sub New()
        Me.moJSONDoc = New JObject()
    End Sub

    ''' <summary>
    ''' Assigning by name replaces any existing property of that name, and the parent must be an
    ''' object. The returned path is the new node's, so adding "items" under "order" returns
    ''' "order.items".
    ''' </summary>
    Public Function AddObject(sName As String, Optional sObjectPath As String = "", Optional oValue As Object = Nothing) As String
        Try
            Dim oParentJObj As JToken = Nothing
            If sObjectPath IsNot Nothing AndAlso sObjectPath.Trim() <> String.Empty Then
                oParentJObj = Me.moJSONDoc.SelectToken(sObjectPath)
                If oParentJObj Is Nothing Then Throw New Exception("JSON Path invalid")
            Else
                oParentJObj = Me.moJSONDoc
            End If

            Dim oNewJToken As JToken
            If oValue IsNot Nothing Then
                Dim oTp = oValue.GetType()
                ' Type checks are exact, so a subclass of DataTable or a List(Of String) falls
                ' through to an empty object, and any other value is ignored.
                If oTp Is GetType(DataTable) Then
                    oNewJToken = GetJArrayFromDataTable(CType(oValue, DataTable))
                ElseIf oTp Is GetType(Generic.List(Of Object)) Then
                    Dim oJArray = New JArray
                    For Each item As Object In CType(oValue, Generic.List(Of Object))
                        ' The string converts to a JValue holding that text, so the integer 5 is
                        ' stored as the string "5".
                        Dim newJToken As JToken = CType(item.ToString(), JToken)
                        oJArray.Add(newJToken)
                    Next
                    oNewJToken = oJArray
                Else
                    oNewJToken = New JObject()
                End If
            Else
                oNewJToken = New JObject()
            End If

            oParentJObj(sName) = oNewJToken
            Return oNewJToken.Path
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The value is always stored as a JSON string. The returned path is the parent's, which is ""
    ''' at the root.
    ''' </summary>
    Public Function AddAttribute(sName As String, sValue As String, Optional sObjectPath As String = "") As String
        Try
            Dim oParentJObj As JToken
            If sObjectPath IsNot Nothing AndAlso sObjectPath.Trim() <> String.Empty Then
                oParentJObj = Me.moJSONDoc.SelectToken(sObjectPath)
                If oParentJObj Is Nothing Then Throw New Exception("JSON Path invalid")
            Else
                oParentJObj = Me.moJSONDoc
            End If

            Dim oNewJToken As JToken = CType(sValue, JToken)
            oParentJObj(sName) = oNewJToken

            Return oParentJObj.Path
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other methods, the path is not trimmed here, so a whitespace-only path still goes
    ''' to SelectToken.
    ''' </summary>
    Public Function RemoveElement(sName As String, Optional sObjectPath As String = "") As String
        Try
            Dim oParentJObject As JObject
            If sObjectPath IsNot Nothing AndAlso sObjectPath <> String.Empty Then
                oParentJObject = GetJObjectFromPath(sObjectPath)
            Else
                oParentJObject = CType(Me.moJSONDoc, JObject)
            End If

            oParentJObject.Remove(sName)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetValue(sName As String, Optional sObjectPath As String = "") As Object

        Dim rtVal As Object

        Try
            Dim JTok As JToken
            If sObjectPath IsNot Nothing AndAlso sObjectPath.Trim() <> String.Empty Then
                ' The path and name are joined with a dot, so path "order" and name "id" select
                ' "order.id".
                JTok = Me.moJSONDoc.SelectToken(sObjectPath & "." & sName)
                If JTok Is Nothing Then Throw New Exception("JSON Path invalid")
            ElseIf sName = Nothing OrElse sName = String.Empty Then
                ' With neither name nor path the root itself is read, and an object root falls to
                ' Case Else and gives Nothing.
                JTok = Me.moJSONDoc
            Else
                JTok = Me.moJSONDoc(sName)
            End If

            If JTok Is Nothing Then
                Throw New Exception("Name is invalid")
            Else
                Select Case JTok.Type
                    Case JTokenType.Array
                        Dim JArr As JArray = CType(JTok, JArray)
                        If JArr.Count > 0 Then
                            ' The first element decides the result. [1,2] gives a List {1,2}, and
                            ' [{"a":1}] gives a DataTable.
                            If JArr.First.GetType() Is GetType(JValue) Then
                                rtVal = GetListFromJArray(JArr)
                            Else
                                rtVal = GetDataTableFromJArray(JArr)
                            End If
                        Else
                            rtVal = Nothing
                        End If

                    Case JTokenType.Integer, JTokenType.Float, JTokenType.String, JTokenType.Boolean
                        ' A scalar needs a name, so a document that is only a scalar cannot be
                        ' read this way.
                        If sName Is Nothing OrElse sName = String.Empty Then Throw New Exception("Name of the Property not set")
                        rtVal = CType(JTok, JValue).Value

                    Case Else
                        rtVal = Nothing
                End Select
            End If
        Catch ex As Exception
            Throw
        End Try

        Return rtVal
    End Function

    Public Function GetJSONString(Optional sPath As String = "") As String
        Try
            ' In VB, Nothing compares equal to String.Empty, so a null path serializes the whole
            ' document.
            If sPath = String.Empty Then
                Return Me.moJSONDoc.ToString()
            Else
                ' Only object nodes are returned. A path to an array, to a value, or to nothing
                ' gives an empty string.
                Dim oNode As JObject = GetJObjectFromPath(sPath)
                If Not oNode Is Nothing Then
                    Return oNode.ToString()
                Else
                    Return String.Empty
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' JToken.ToString produces indented JSON.
    ''' </summary>
    Public Overloads Function ToString() As String
        Try
            Return Me.moJSONDoc.ToString()
        Catch ex As Exception
            Throw
        End Try
    End Function


    Private Function GetJObjectFromPath(ByVal sPath As String) As JObject
        Try
            ' The cast throws when the token is an array or a value, and the Catch turns that into
            ' Nothing.
            Return CType(Me.moJSONDoc.SelectToken(sPath), JObject)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function GetListFromJArray(oJArray As JArray) As Generic.List(Of Object)
        Try
            Dim oList As New Generic.List(Of Object)
            For Each element In oJArray
                Dim oJVal As JValue = CType(element, JValue)
                oList.Add(oJVal.Value)
            Next
            Return oList
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function GetJArrayFromDataTable(oValue As DataTable) As JArray
        Try
            Dim oJArray As New JArray
            For Each row As DataRow In oValue.Rows
                Dim jRow As New JObject()
                For Each column As DataColumn In oValue.Columns
                    ' Every cell is stored via ToString, so column types are lost and DBNull
                    ' becomes "".
                    jRow(column.ColumnName) = row(column).ToString()
                Next
                oJArray.Add(jRow)
            Next
            Return oJArray
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function GetDataTableFromJArray(oJArray As JArray) As DataTable
        Try
            Dim dt As New DataTable
            Dim jo As JObject
            Dim dr As DataRow

            ' Columns are added on demand with the default String type. A row that lacks a
            ' property keeps DBNull in that column.
            For Each element In oJArray.Children()
                jo = CType(element, JObject)
                dr = dt.Rows.Add()

                For Each [property] In jo.Children(Of JProperty)()
                    If Not dt.Columns.Contains([property].Name) Then dt.Columns.Add([property].Name)
                    dr([property].Name) = [property].Value
                Next
            Next
            Return dt
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
