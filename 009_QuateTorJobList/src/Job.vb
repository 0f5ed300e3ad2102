Imports System.ComponentModel
Imports System.IO

Public Class Job

#Region "Fields"

	''' <summary>
	''' Gets or sets reference to <see cref="Parameter"/> of <see cref="Job"/>.
	''' </summary>
	Private ReadOnly _parameters As New List(Of Parameter)

	''' <summary>
	''' Path to the <see cref="Job"/> file.
	''' </summary>
	Dim _job As String = ""

	''' <summary>
	''' Gets or sets information about if Parameters collection should refresh own data.
	''' </summary>
	Friend ParameterAutorefresh As Boolean = True

#End Region

#Region "Constructor"

	''' <summary>
	''' Inits a new instance of <see cref="Job"/> object.
	''' </summary>
	Public Sub New()
		Guid = "{" + System.Guid.NewGuid.ToString() + "}"
		Name = ""
		Description = ""
	End Sub

#End Region

#Region "Propertis"

	''' <summary>
	''' Gets or sets unique identifiaction of job. 
	''' </summary>
	<Browsable(False)>
	Public Property Guid() As String

	''' <summary>
	''' Gets or sets name of Job.
	''' </summary>
	<Category("Global_Category_Appearance")>
	<DisplayName("Job_Name_DisplayName")>
	<Description("Job_Name_Description")>
	<DefaultValue("")>
	<Required>
	Public Property Name() As String

	''' <summary>
	''' Gets or sets description of Job.
	''' </summary>
	<Category("Global_Category_Appearance")>
	<DisplayName("Job_Description_DisplayName")>
	<Description("Job_Description_Description")>
	<DefaultValue("")>
	Public Property Description() As String

	''' <summary>
	''' Gets or sets path to the <see cref="Job"/> file.
	''' </summary>
	<Category("Global_Category_Behavior")>
	<DisplayName("Job_Job_DisplayName")>
	<Description("Job_Job_Description")>
	<DefaultValue("")>
	<Required>
	<FileAttribute(FileAttribute.FileDialog.Open, "Job_Job_DialogTitle", "Job_Job_DialogFilter")>
	Public Property dt() As String
		Get
			Return _job
		End Get
		Set(value As String)
			' Example: "C:\jobs\Weld.DPSJOB" is stored as "Weld". Other values, including
			' paths, are stored unchanged.
			If value.EndsWith(".dpsjob", StringComparison.OrdinalIgnoreCase) Then
				_job = IO.Path.GetFileNameWithoutExtension(value)
			Else
				_job = value
			End If
		End Set
	End Property

	''' <summary>
	''' Gets reference to collection of parameters of <see cref="Job"/>.
	''' </summary>
	<Browsable(False)>
	<IgnoreSave()>
	Public ReadOnly Property Parameters() As List(Of Parameter)
		Get
			If ParameterAutorefresh Then
				' The WHERE 1=0 filter returns no rows, so only the table's schema is read,
				' and its visible columns define the parameters.
				Dim tbl = JobListSettings.Datasource.Read("SELECT * FROM JobList_Files WHERE 1=0", True)
				If tbl IsNot Nothing Then
					'add parameters
					Dim cols = (From col As DataColumn In tbl.Columns Where Not DataSourceJobList.NotVisibleTableColumns.Contains(col.ColumnName, StringComparer.OrdinalIgnoreCase)).Select(Function(col) col.ColumnName).ToList

					RefreshParameters(cols)
					' Set only after a successful read, so a failed read (Nothing) is retried
					' on the next access.
					ParameterAutorefresh = False
				End If
			End If
			Return _parameters
		End Get
	End Property

#End Region

#Region "Public method"

	''' <summary>
	''' Returns copy of current <see cref="Job"/> with only new name.
	''' </summary>
	''' <param name="nameOfJob">Name of new copy.</param>
	''' <returns>Returns copy of current <see cref="Job"/>.</returns>
	Public Function CopyJob(nameOfJob As String) As Job
		Dim ret As New Job()
		' Kept so the copy ends with its own id, whatever the XML round trip assigns.
		Dim id = ret.Guid
		XmlUtils.XmlToJob(XmlUtils.JobToXml(Me), ret)
		' Fresh ids keep the copied parameters distinct from the source's.
		For Each para In ret.Parameters
			para.Guid = "{" + System.Guid.NewGuid.ToString() + "}"
		Next
		ret.Guid = id
		ret.Name = nameOfJob
		Return ret
	End Function

#End Region

#Region "Private methods"

	''' <summary>
	''' Leaves exactly one parameter per column, ordered like cols.
	''' </summary>
	Private Sub RefreshParameters(cols As List(Of String))
		' remove unused parameters
		_parameters.RemoveAll(Function(col) Not cols.Contains(col.Name, StringComparer.OrdinalIgnoreCase))

		' add new columns
		For Each col In cols
			Dim para = _parameters.Find(Function(p) p.Name.Equals(col, StringComparison.OrdinalIgnoreCase))
			If para Is Nothing Then
				para = New Parameter() With {.Name = col}
				_parameters.Add(para)
			Else
				' remove duplicity
				Dim dups = _parameters.FindAll(Function(p) p.Name.Equals(col, StringComparison.OrdinalIgnoreCase))
				' The first match, the one Find returned, is kept and later matches are
				' removed.
				If dups.Count > 1 Then
					For i = 1 To dups.Count - 1
						_parameters.Remove(dups(i))
					Next
				End If
			End If
			' Adopts the column's exact casing. The sort below uses case-sensitive IndexOf, so
			' a mismatched name would get -1 and sort first.
			para.Name = col
		Next

		' order by cols
		_parameters.Sort(Function(x, y) cols.IndexOf(x.Name).CompareTo(cols.IndexOf(y.Name)))
	End Sub

#End Region

End Class
