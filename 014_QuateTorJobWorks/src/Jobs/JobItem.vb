' A bindable description of one configured job: the job file path, display name, description, icon
' and a set of Show flags. Each of these raises PropertyChanged when set, so bound views update.
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase

Namespace Jobs
	Public Class JobItem
		Inherits ViewModel


#Region " Properties "

		''' <summary>
		''' JobId can only be set from inside this assembly; both constructors assign a fresh GUID
		''' string, so each new item gets its own id.
		''' </summary>
		Public Property JobId() As String
			Get
				Return _jobId
			End Get
			Friend Set(ByVal value As String)
				_jobId = value
				OnPropertyChanged("JobId")
			End Set
		End Property
		Private _jobId As String = String.Empty

		Public Property Jobpath() As String
			Get
				Return _jobpath
			End Get
			Set(ByVal value As String)
				_jobpath = value
				OnPropertyChanged("Jobpath")
			End Set
		End Property
		Private _jobpath As String = String.Empty

		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
				OnPropertyChanged("Name")
			End Set
		End Property
		Private _name As String = String.Empty

		Public Property Description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				_description = value
				OnPropertyChanged("Description")
			End Set
		End Property
		Private _description As String = String.Empty

		Public Property Icon() As String
			Get
				Return _icon
			End Get
			Set(ByVal value As String)
				_icon = value
				OnPropertyChanged("Icon")
			End Set
		End Property
		Private _icon As String = String.Empty

		''' <summary>
		''' IconIndex carries the IgnoreSave attribute and, unlike the other properties, raises no
		''' change notification; it starts at -1.
		''' </summary>
		<AppSettings.IgnoreSave()>
		Public Property IconIndex As Integer = -1

		''' <summary>
		''' Every Show flag defaults to True.
		''' </summary>
		Public Property ShowInMenu() As Boolean
			Get
				Return _showInMenu
			End Get
			Set(ByVal value As Boolean)
				_showInMenu = value
				OnPropertyChanged("ShowInMenu")
			End Set
		End Property
		Private _showInMenu As Boolean = True

		Public Property ShowInToolbar() As Boolean
			Get
				Return _showInToolbar
			End Get
			Set(ByVal value As Boolean)
				_showInToolbar = value
				OnPropertyChanged("ShowInToolbar")
			End Set
		End Property
		Private _showInToolbar As Boolean = True

		Public Property ShowAssembly() As Boolean
			Get
				Return _showAssembly
			End Get
			Set(ByVal value As Boolean)
				_showAssembly = value
				OnPropertyChanged("ShowAssembly")
			End Set
		End Property
		Private _showAssembly As Boolean = True

		Public Property ShowDrawing() As Boolean
			Get
				Return _showDrawing
			End Get
			Set(ByVal value As Boolean)
				_showDrawing = value
				OnPropertyChanged("ShowDrawing")
			End Set
		End Property
		Private _showDrawing As Boolean = True

		Public Property ShowPart() As Boolean
			Get
				Return _showPart
			End Get
			Set(ByVal value As Boolean)
				_showPart = value
				OnPropertyChanged("ShowPart")
			End Set
		End Property
		Private _showPart As Boolean = True

		Public Property ShowNoDoc() As Boolean
			Get
				Return _showNoDoc
			End Get
			Set(ByVal value As Boolean)
				_showNoDoc = value
				OnPropertyChanged("ShowNoDoc")
			End Set
		End Property
		Private _showNoDoc As Boolean = True

#End Region


#Region " Constructor "

		''' <summary>
		''' Only generates an id; every text property stays empty.
		''' </summary>
		Public Sub New()
			JobId = Guid.NewGuid().ToString()
		End Sub
		''' <summary>
		''' Assigns through the properties, so each assignment raises PropertyChanged; the id is
		''' generated last.
		''' </summary>
		Public Sub New(ByVal jobPath As String, ByVal name As String, ByVal description As String, ByVal icon As String)
			Me.Jobpath = jobPath
			Me.Name = name
			Me.Icon = icon
			Me.Description = description

			JobId = Guid.NewGuid().ToString()
		End Sub

#End Region


#Region " Methods "

		''' <summary>
		''' The display text is Name; if Name was set to Nothing, this returns Nothing.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Name
		End Function

#End Region

	End Class
End Namespace
