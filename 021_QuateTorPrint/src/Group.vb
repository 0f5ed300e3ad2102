' Holds a named group that shares the input formats, output groups and users lists of a
' PrintConfiguration, plus a default output group. The default is kept as an object and exposed
' both by Guid (saved) and by name (shown in the property grid with a dropdown of the output group
' names). Each read of Assignments reconciles a private list of InputInputFormat pairings with the
' current input formats.
Imports System.ComponentModel
Imports System.Linq

Public Class Group

	Private ReadOnly _assignments As New List(Of InputInputFormat)

	Private ReadOnly _users As List(Of User)
	Private ReadOnly _inputFormats As List(Of InputFormat)
	Private ReadOnly _outputGroups As List(Of OutputGroup)

	Public Sub New(printConfiguration As PrintConfiguration)
		' Wraps the new Guid's default hyphenated text in braces.
		Guid = "{" & System.Guid.NewGuid().ToString() & "}"
		Name = ""
		Description = ""
		' The lists are taken as references, not copied, so later additions in the configuration
		' show up here; printConfiguration must not be Nothing.
		_inputFormats = printConfiguration.InputFormats
		_outputGroups = printConfiguration.OutputGroups
		_users = printConfiguration.Users
	End Sub

	<Browsable(False)>
	<IgnoreSave()>
	Public ReadOnly Property AllInputFormats() As List(Of InputFormat)
		Get
			Return _inputFormats
		End Get
	End Property

	<Browsable(False)>
	<IgnoreSave()>
	Public ReadOnly Property AllUsers() As List(Of User)
		Get
			Return _users
		End Get
	End Property

	<Browsable(False)>
	Public Property Guid() As String

	<Category("Global_Category_Appearance")>
	<DisplayName("Group_Name_DisplayName")>
	<Description("Group_Name_Description")>
	<System.ComponentModel.DefaultValue("")>
	<Required()>
	Public Property Name() As String

	<Category("Global_Category_Appearance")>
	<DisplayName("Group_Description_DisplayName")>
	<Description("Group_Description_Description")>
	<System.ComponentModel.DefaultValue("")>
	Public Property Description() As String

	<Browsable(False)>
	<IgnoreSave()>
	Public Property StandardOutputGroup() As OutputGroup

	<Browsable(False)>
	Public Property StandardOutputGroupGuid() As String
		Get
			If StandardOutputGroup IsNot Nothing Then
				Return StandardOutputGroup.Guid
			Else
				Return ""
			End If
		End Get
		Set(value As String)
			If String.IsNullOrEmpty(value) Then
				StandardOutputGroup = Nothing
			Else
				' Case-insensitive match on Guid. If nothing matches, the current default stays as
				' it is rather than being cleared, and among duplicates the first match wins.
				Dim gs = From m In _outputGroups Where m.Guid.Equals(value, StringComparison.OrdinalIgnoreCase)
				If gs.Count > 0 Then
					StandardOutputGroup = gs(0)
				End If
			End If
		End Set
	End Property

	<Category("Global_Category_Properties")>
	<DisplayName("Group_StandardOutputGroup_DisplayName")>
	<Description("Group_StandardOutputGroup_Description")>
	<System.ComponentModel.DefaultValue("")>
	<Required()>
	<IgnoreSave()>
	<TypeConverter(GetType(ListOutputGroupsConverter))>
	Public Property StandardOutputGroupName() As String
		Get
			If StandardOutputGroup IsNot Nothing Then
				Return StandardOutputGroup.Name
			Else
				Return ""
			End If
		End Get
		Set(value As String)
			If String.IsNullOrEmpty(value) Then
				StandardOutputGroup = Nothing
			Else
				' Same lookup as the Guid setter but by name; an unknown name leaves the default
				' unchanged.
				Dim gs = From m In _outputGroups Where m.Name.Equals(value, StringComparison.OrdinalIgnoreCase)
				If gs.Count > 0 Then
					StandardOutputGroup = gs(0)
				End If
			End If
		End Set
	End Property

	<Browsable(False)>
	<IgnoreSave()>
	Public ReadOnly Property Assignments() As List(Of InputInputFormat)
		Get
			' irgendetwas stimmt hier nicht. ich bekomme die selektion nicht so hin 
			' wie ich mir das vorstelle deshalb der workaround.
			_assignments.RemoveAll(
				Function(ifl)
					' Drops every pairing whose InputFormat is no longer in the configuration's
					' list, so a removed input format loses its pairing and its alternative.
					Return (Not _inputFormats.Contains(ifl.InputFormat) Or (ifl.InputFormat IsNot Nothing AndAlso Not _inputFormats.Contains(ifl.InputFormat)))
				End Function
			)
			' Adds a pairing with no alternative for each input format not yet paired, matched by
			' reference; existing pairings keep their AlternativeInputFormat.
			For Each inf In _inputFormats
				If _assignments.Exists(Function(inl) inl.InputFormat Is inf) Then
					Continue For
				End If
				' alle Neuen hinzufügen
				Dim ifl = New InputInputFormat With {
					.InputFormat = inf
				}
				_assignments.Add(ifl)
			Next
			' nach Namen sortieren
			_assignments.Sort(
				Function(x, y)
					' Ordinal comparison, so case matters: "Zeta" sorts before "alpha".
					Return String.Compare(x.InputFormat.Name, y.InputFormat.Name, StringComparison.Ordinal)
				End Function)
			' Returns the live private list, so changes made through it persist between reads.
			Return _assignments
		End Get
	End Property

	''' <summary>
	''' Supplies the dropdown for StandardOutputGroupName: an empty entry, then each output group's
	''' name in list order. It is exclusive, so only these values can be picked.
	''' </summary>
	Private Class ListOutputGroupsConverter
		Inherits StringConverter

		Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
			Dim list As New List(Of String)
			' or retrieve your list from somewhere
			Dim outputGroups As List(Of OutputGroup) = TryCast(context.Instance.instance, Group)._outputGroups
			' Choosing this empty entry clears the default through the name setter.
			list.Add("")
			If outputGroups IsNot Nothing Then
				list.AddRange(outputGroups.Select(Function(group) group.Name))
			End If
			Return New StandardValuesCollection(list)
		End Function

		Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
			Return True
		End Function

		Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
			Return True
		End Function
	End Class
End Class
