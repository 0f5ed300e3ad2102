Imports System.ComponentModel

''' <summary>
''' Holds a named input format with minimum and maximum width and height, described through
''' attributes for property editing.
''' </summary>
Public Class InputFormat


	''' <summary>
	''' Returns the object itself, or Nothing when Guid is Nothing or empty; it is excluded from
	''' saving and hidden from the property grid.
	''' </summary>
	<IgnoreSave()>
	<HideInPropertyGrid()>
	Public ReadOnly Property Instance() As InputFormat
		Get
			' An object whose Guid has been cleared reports no instance.
			If String.IsNullOrEmpty(Guid) Then
				Return Nothing
			End If
			Return Me
		End Get
	End Property

	Public Sub New()
		' Each new object gets a fresh braced identifier, for example
		' {1b4e28ba-2fa1-11d2-883f-0016d3cca427}, so Instance returns the object until Guid is
		' cleared.
		Guid = "{" & System.Guid.NewGuid().ToString() & "}"
		' Name and Description start as empty strings, not Nothing.
		Name = ""
		Description = ""
		' All four size limits start at zero.
		MinWidth = 0
		MaxWidth = 0
		MinHeight = 0
		MaxHeight = 0
	End Sub

	''' <summary>
	''' Not browsable, so the identifier stays out of property editing.
	''' </summary>
	<Browsable(False)>
	Public Property Guid() As String

	<Category("Global_Category_Appearance")>
	<DisplayName("InputFormat_Name_DisplayName")>
	<Description("InputFormat_Name_Description")>
	<System.ComponentModel.DefaultValue("")>
	<Required()>
	Public Property Name() As String

	<Category("Global_Category_Appearance")>
	<DisplayName("InputFormat_Description_DisplayName")>
	<Description("InputFormat_Description_Description")>
	<System.ComponentModel.DefaultValue("")>
	Public Property Description() As String

	''' <summary>
	''' The four bounds are independent Doubles, and setting one neither changes nor checks another.
	''' </summary>
	<Category("Global_Category_Properties")>
	<DisplayName("InputFormat_MinWidth_DisplayName")>
	<Description("InputFormat_MinWidth_Description")>
	<System.ComponentModel.DefaultValue("")>
	Public Property MinWidth() As Double

	<Category("Global_Category_Properties")>
	<DisplayName("InputFormat_MaxWidth_DisplayName")>
	<Description("InputFormat_MaxWidth_Description")>
	<System.ComponentModel.DefaultValue("")>
	Public Property MaxWidth() As Double

	<Category("Global_Category_Properties")>
	<DisplayName("InputFormat_MinHeight_DisplayName")>
	<Description("InputFormat_MinHeight_Description")>
	<System.ComponentModel.DefaultValue("")>
	Public Property MinHeight() As Double

	<Category("Global_Category_Properties")>
	<DisplayName("InputFormat_MaxHeight_DisplayName")>
	<Description("InputFormat_MaxHeight_Description")>
	<System.ComponentModel.DefaultValue("")>
	Public Property MaxHeight() As Double

End Class
