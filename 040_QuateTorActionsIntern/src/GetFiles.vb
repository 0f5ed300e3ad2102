' Collects file paths, or bare file names, under a start directory that match one or more
' ';'-separated patterns, and stores them as a List(Of String) in a run-context variable. Run
' resolves the start path and the pattern and lets GetFilesRecursive fill one shared list. It then
' either replaces the variable's content or adds to the list already held there. GetFilesRecursive
' walks depth-first: each directory's own matches are de-duplicated, sorted and added before its
' subdirectories are visited. The result is therefore sorted per directory, not across the whole
' list.
Imports System.ComponentModel
Imports System.IO
Imports QuateTor.Interfaces

<Interfaces.Action("{829EF92E-0C0A-46FE-B044-6A1866ACA0D6}", _
    Name:="GetFiles", _
    Title:="Dateiliste holen", _
    Description:="Gibt eine Liste mit Dateinamen (inkl. deren Pfad) nach einem Suchkriterium zurück.", _
    Category:="Global_Catergory_Filesystem", _
    Position:=3, _
    AllowSubAction:=False _
)> _
Public Class GetFiles
    Implements Interfaces.IAction

    Private _StartPath As String = ""
    <CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Pfad")> _
    <Description("Geben Sie den Startpfad der Dateisuche an.")> _
    <PropertyOrder(1)> _
    <Interfaces.File(Interfaces.FileAttribute.FileDialog.open_f, "", "")> _
    <Interfaces.Required()> _
    <Interfaces.Variable(AllowConstant:=False)> _
    Public Property StartPath() As String
        Get
            Return _StartPath
        End Get
        Set(ByVal value As String)
            _StartPath = value
        End Set
    End Property

    Private _SubDirectory As Boolean = False
    <CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Unterverzeichnisse")> _
    <Description("Geben Sie an, ob Unterverzeichnisse mit durchsucht werden.")> _
    <DefaultValue(False)> _
    <PropertyOrder(2)> _
    Public Property SubDirectory() As Boolean
        Get
            Return _SubDirectory
        End Get
        Set(ByVal value As Boolean)
            _SubDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' An empty or unresolvable-to-empty pattern becomes "*.*" in Run.
    ''' </summary>
    Private _SearchPattern As String = ""
    <CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Suchfilter")> _
    <Description("Geben Sie einenSuchfilter an (z.B. *.txt). Auch mehrere Suchfilter sind möglich. Diese werden mit ; getrennt (z.B. *.txt;*.csv)")> _
    <PropertyOrder(3)> _
    <Interfaces.Variable(AllowConstant:=False)> _
    Public Property SearchPattern() As String
        Get
            Return _SearchPattern
        End Get
        Set(ByVal value As String)
            _SearchPattern = value
        End Set
    End Property

    Private _HiddenFiles As Boolean = False
    <CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Versteckte Dateien")> _
    <Description("Sollen versteckte Dateien mit in die Dateiliste kommen")> _
    <DefaultValue(False)> _
    <PropertyOrder(4)> _
    Public Property HiddenFiles() As Boolean
        Get
            Return _HiddenFiles
        End Get
        Set(ByVal value As Boolean)
            _HiddenFiles = value
        End Set
    End Property

    ''' <summary>
    ''' When True, new entries are added after the list already in the output variable instead of
    ''' replacing it.
    ''' </summary>
    Private _NoListClear As Boolean = False
    <CategoryOrder("Global_Category_Options", 2)> _
    <DisplayName("Liste nicht leeren")> _
    <Description("Geben Sie an, ob die Liste mit Dateien vorher nicht geleert werden soll.")> _
    <DefaultValue(False)> _
    <PropertyOrder(1)> _
    Public Property NoListClear() As Boolean
        Get
            Return _NoListClear
        End Get
        Set(ByVal value As Boolean)
            _NoListClear = value
        End Set
    End Property

    Private _OnlyFilenames As Boolean = False
    <CategoryOrder("Global_Category_Options", 2)> _
    <Description("Es werden nur die Dateinamen ohne Pfad zurückgegeben")> _
    <DefaultValue(False)> _
    <PropertyOrder(2)> _
    Public Property OnlyFilenames() As Boolean
        Get
            Return _OnlyFilenames
        End Get
        Set(ByVal value As Boolean)
            _OnlyFilenames = value
        End Set
    End Property

    ''' <summary>
    ''' A variable name used as given; Run does not resolve it.
    ''' </summary>
    Private _Variable As String = ""
    <CategoryOrder("Global_Category_Output", 3)> _
    <DisplayName("Variable")> _
    <Description("Geben die den Namen der Variable ein, in dem die Liste der Dateinamen abgelegt werden soll.")> _
    <PropertyOrder(1)> _
    <Interfaces.Variable(True)> _
    <Interfaces.Required()> _
    Public Property Variable() As String
        Get
            Return _Variable
        End Get
        Set(ByVal value As String)
            _Variable = value
        End Set
    End Property


    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        ' The start path is resolved as a variable expression before it is checked, so a setting
        ' that resolves to empty is rejected here.
        Dim mStartPath As String = context.Variable.Resolve(Me.StartPath)
        If (mStartPath Is Nothing) OrElse (mStartPath.Length = 0) Then
            Throw New ApplicationException("Pfad wurde nicht angegeben")
        End If
        If (Variable Is Nothing) OrElse (Variable.Length = 0) Then
            Throw New ApplicationException("Variablennamen wurde nicht angegeben")
        End If

        ' Reads the backing field directly, which holds the same value as SearchPattern.
        Dim mSearchPattern As String = context.Variable.Resolve(Me._SearchPattern)
        If (mSearchPattern Is Nothing) OrElse (mSearchPattern.Length = 0) Then
            mSearchPattern = "*.*"
        End If

        Dim mFiles As New List(Of String)
        Try
            ' Errors from the walk, such as a missing directory or denied access, are rethrown as
            ' ApplicationException with only their message. No partial list is stored.
            Dim dir As New DirectoryInfo(mStartPath)
            Me.GetFilesRecursive(dir, mSearchPattern, Me.SubDirectory, Me.HiddenFiles, Me.OnlyFilenames, mFiles)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try

        If Me.NoListClear Then
            ' CType throws if the variable holds a value of another type, and a variable holding
            ' Nothing is simply replaced by the new list. The existing list object is extended in
            ' place, so names already in it are added again if found once more.
            Dim oldContent As List(Of String) = CType(context.Variable.[Get](Variable), List(Of String))
            If oldContent IsNot Nothing Then
                oldContent.AddRange(mFiles)
                mFiles = oldContent
            End If
        End If

        context.Variable.[Set](Variable, mFiles)
    End Sub

    ''' <summary>
    ''' Results accumulate in files, which is shared by every recursion level; mList holds only this
    ''' directory's matches.
    ''' </summary>
    Private Sub GetFilesRecursive(ByVal dir As System.IO.DirectoryInfo, ByVal searchPattern As String, ByVal subDirectory As Boolean, ByVal hidden As Boolean, ByVal filenames As Boolean, ByVal files As List(Of String))
        Dim mList As New List(Of String)
        Try
            ' Each ';'-separated pattern is searched separately. A file matching two patterns,
            ' for example "a.txt" with "*.txt;*.*", is listed only once.
            Dim strF() As String = Split(searchPattern, ";")
            For Each strSingle As String In strF
                ' TopDirectoryOnly is used because subdirectories are handled by the recursion
                ' below, which is what gives the per-directory sorting.
                For Each f As System.IO.FileInfo In dir.GetFiles(strSingle, IO.SearchOption.TopDirectoryOnly)
                    ' An error while inspecting a single file is swallowed, and that file is
                    ' skipped.
                    Try
                        ' The duplicate test compares the form that will be stored. mList is per
                        ' directory, so with file names only, identical names from different
                        ' directories are all kept.
                        Dim mAdd As Boolean = Not mList.Contains(If(filenames, f.Name, f.FullName))
                        ' Hidden files are dropped unless hidden is True, by testing the Hidden
                        ' attribute bit.
                        If (hidden = False) AndAlso (f.Attributes And IO.FileAttributes.Hidden) > 0 Then
                            mAdd = False
                        End If
                        If mAdd Then
                            If filenames Then
                                mList.Add(f.Name)
                            Else
                                mList.Add(f.FullName)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next
        Catch ex As Exception
            ' Errors listing this directory propagate unchanged to Run.
            Throw
        End Try

        ' List.Sort uses the default culture-sensitive string comparison and orders only this
        ' directory's entries.
        mList.Sort()
        files.AddRange(mList)

        ' Subdirectories are visited after this directory's files. Hidden directories are still
        ' entered, since the hidden filter applies only to files.
        If subDirectory Then
            Try
                For Each d As System.IO.DirectoryInfo In dir.GetDirectories
                    GetFilesRecursive(d, searchPattern, subDirectory, hidden, filenames, files)
                Next
            Catch ex As Exception
                ' One subdirectory that cannot be listed ends the whole walk.
                Throw
            End Try
        End If
    End Sub

End Class
