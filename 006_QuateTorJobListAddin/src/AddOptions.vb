' Holds the options for adding files to a job list as a bindable object, and starts the job list
' GUI. Each settable property raises PropertyChanged through PropChanged, so bound views refresh
' when a value is replaced. The constructor stores the extension list, the GUI folder and the user
' name, then seeds four options from JobListUserSettings. RunJobListExe later uses the stored
' folder and user to launch the executable.
Imports System.ComponentModel

Public Class AddOptions 
    Implements INotifyPropertyChanged

    Public event PropertyChanged as PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _extensionsToShow As New List(of String)
    ''' <summary>
    ''' Returns the same list object passed to the constructor, because the field's initial empty
    ''' list is replaced in New.
    ''' </summary>
    Public ReadOnly Property ExtensionsToShow as List(of String)
        get
            Return _extensionsToShow
        End get
    End Property

    Private _selectedExtensions As New List(of String)
    Public Property SelectedExtensions() As List(of String)
        get
            Return _selectedExtensions
        End get
        set(ByVal value As List(of String))
            ' Only replacing the whole list raises the event; adding to or removing from the
            ' current list does not.
            _selectedExtensions = value
            PropChanged("SelectedExtensions")
        End set
    End Property

    Private _LastVersion As EPDMVersion = EPDMVersion.LastVersion
    Public Property LastVersion() As EPDMVersion
        get
            Return _LastVersion
        End get
        set(ByVal value As EPDMVersion)
            _LastVersion = value
            PropChanged("LastVersion")
        End set
    End Property


    Private _topOnly As EPDMstructure = EPDMstructure.OnlySelected
    Public Property TopOnly() As EPDMstructure
        get
            Return _topOnly
        End get
        set(ByVal value As EPDMstructure)
            _topOnly = value
            PropChanged("TopOnly")
        End set
    End Property

    Private _openJobList As Boolean = True
    Public Property OpenJobList() As Boolean
        get
            Return _openJobList
        End get
        set(ByVal value As Boolean)
            _openJobList = value
            PropChanged("OpenJobList")
        End set
    End Property

    Private _consolidateFiles As Boolean = True
    Public Property ConsolidateFiles() As Boolean
        Get
            Return _consolidateFiles
        End Get
        Set(ByVal value As Boolean)
            _consolidateFiles = value
            PropChanged("ConsolidateFiles")
        End Set
    End Property

    ''' <summary>
    ''' Callers pass the property name as a literal, so renaming a property means updating its
    ''' string too, or bound views stop refreshing.
    ''' </summary>
    Private Sub PropChanged (prop As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
    End Sub


    Private _pathToJobList as String
    Private _epdmUser as String

    Public Sub New (extensionsToShow As List(Of String), pathToJobList As String, epdmUser As String)
        _extensionsToShow = extensionsToShow
        _pathToJobList = pathToJobList
        _epdmUser = epdmUser

        ' The setters are used here, so stored settings override the field defaults; events raised
        ' now reach no handler, since none can subscribe before New returns.
        LastVersion = JobListUserSettings.Version
        TopOnly = JobListUserSettings.TopOnly
        OpenJobList = JobListUserSettings.OpenJobList
        ConsolidateFiles = JobListUserSettings.ConsolidateFiles
    End Sub

    Public Sub RunJobListExe()
        ' A null or empty folder shows a critical message and starts nothing.
        If String.IsNullOrEmpty(_pathToJobList) Then
            MsgBox(My.Resources.Language.Msg_NoPathToJobList & vbNewLine & My.Resources.Language.Error_AskAdmin, MsgBoxStyle.Critical, My.Resources.Language.Title)
            Exit Sub
        End If

        Dim pathGui as String = System.IO.Path.Combine(_pathToJobList, "QuateTor.JobList.Gui.exe")

        ' The user name is wrapped in quotes so that a name with spaces reaches the executable as
        ' a single argument.
        System.Diagnostics.Process.Start(pathGui, ControlChars.Quote & _epdmUser & ControlChars.Quote)
    End Sub
End Class
