' Represents a user tied to one group from the configuration's group list, which the constructor
' keeps by reference. GroupName and GroupGuid are two views of the same Group: reading returns the
' group's name or GUID, or empty when there is no group. Setting empty clears the group, and a
' non-empty value selects the first case-insensitive match, leaving Group unchanged when nothing
' matches. The nested converter offers the group names as a fixed choice list in a property grid.
Imports System.ComponentModel


Public Class User
    Private ReadOnly _groups As List(Of Group)
    <Browsable(False)> Public Property Guid As String = "{" & System.Guid.NewGuid().ToString & "}"
    <Category("Global_Category_Appearance")>
    <DisplayName("User_Name_DisplayName")>
    <Description("User_Name_Description")>
    <DefaultValue("")> <Required()> Public Property Name As String = ""
    <Category("Global_Category_Appearance")>
    <DisplayName("User_Description_DisplayName")>
    <Description("User_Description_Description")>
    <DefaultValue("")> Public Property Description As String = ""
    <Category("Global_Category_Properties")>
    <DisplayName("User_EMail_DisplayName")>
    <Description("User_EMail_Description")>
    <DefaultValue("")> Public Property EMail As String = ""
    <Category("Global_Category_Properties")>
    <DisplayName("User_Group_DisplayName")>
    <Description("User_Group_Description")>
    <DefaultValue("")> <Required()>
    <TypeConverter(GetType(ListGroupsConverter))> <IgnoreSave()>
    Public Property GroupName() As String
        Get
            If Not Group Is Nothing Then
                Return Group.Name
            End If
            Return ""
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) Then
                Group = Nothing
                Return
            End If
            Dim newGroup = From g As Group In _groups Where g.Name.Equals(value, StringComparison.OrdinalIgnoreCase)
            If newGroup.Count > 0 Then
                Group = newGroup(0)
            End If
        End Set
    End Property
    Public Sub New(printConfiguration As PrintConfiguration)
        _groups = printConfiguration.Groups
    End Sub
    ''' <summary>
    ''' Group and GroupName carry IgnoreSave; GroupGuid, which sets the same Group, does not.
    ''' </summary>
    <Browsable(False)> <IgnoreSave()>
    Public Property Group As Group
    <Browsable(False)>
    Public Property GroupGuid() As String
        Get
            If Not Group Is Nothing Then
                Return Group.Guid
            End If
            Return ""
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) Then
                Group = Nothing
                Return
            End If
            ' The braces are part of the compared text, so a GUID given without them finds no
            ' group.
            Dim newGroup = From g As Group In _groups Where g.Guid.Equals(value, StringComparison.OrdinalIgnoreCase)
            If newGroup.Count > 0 Then
                Group = newGroup(0)
            End If
        End Set
    End Property

    Private Class ListGroupsConverter
        Inherits StringConverter

        Public Sub New()
            'Do nothing
        End Sub

        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim myList As New List(Of String)
            ' Names come from the list captured at construction, so groups added to the
            ' configuration later appear the next time the list is built.
            Dim groups = (TryCast(context.Instance.instance, User))._groups
            ' The empty first entry lets the user clear the group, which the GroupName setter
            ' turns into Nothing.
            myList.Add("")
            If Not groups Is Nothing Then
                myList.AddRange(From group As Group In groups Select group.Name)
            End If
            Return New TypeConverter.StandardValuesCollection(myList)
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            ' We have a list of groups to choose from
            Return True
        End Function

        ''' <summary>
        ''' Returning True limits the grid to the listed names, so free text cannot be entered.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            ' No other values are allowed
            Return True
        End Function

    End Class

End Class
