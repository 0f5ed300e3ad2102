' Per-run context handed out as IRunContext: a key/value store of run information, a lazily
' created Variable and Runner, logging through one LogHelper, path resolution relative to the
' configuration file, and action-type lookup by GUID. Run information lives in one dictionary
' keyed either by RunInfoType values or by strings; the typed and named indexers and RunInfoSet
' all pass their key as Object to the Friend indexer. Variable and Runner both receive the same
' LogHelper that Log writes to, so all their output goes through one logger.
Imports QuateTor.Interfaces

Namespace QuateTor
Public Class RunContext
    Implements IRunContext

    ''' <summary>
    ''' Created on first access and dropped entirely whenever the Reset key is read or written.
    ''' </summary>
    Private _runInfo As Dictionary(Of Object, Object)
    Private ReadOnly _log As LogHelper
    Private _variable As Variable
    Private _runner As Runner


    Friend Property RunExit As Boolean = False


    Sub New()
        _log = New LogHelper
    End Sub

    Friend Sub RunInfoSet(ByVal type As IRunContext.RunInfoType, ByVal value As Object)
        ' CObj routes to the Object indexer rather than the read-only typed one, so setting by
        ' type is possible only inside the assembly.
        Me.RunInfo(CObj(type)) = value
    End Sub

    Public Default ReadOnly Property RunInfo(ByVal type As IRunContext.RunInfoType) As Object Implements IRunContext.RunInfo
        Get
            Return Me.RunInfo(CObj(type))
        End Get
    End Property

    Public Default Property RunInfo(ByVal name As String) As Object Implements IRunContext.RunInfo
        Get
            Return Me.RunInfo(CObj(name))
        End Get
        Set(value As Object)
            Me.RunInfo(CObj(name)) = value
        End Set
    End Property

    Friend Default Property RunInfo(ByVal nameOrType As Object) As Object
        Get
            ' Reading or writing the Reset key clears all run information, not just one entry;
            ' e.g. reading RunInfo(Reset) returns Nothing and the next access starts from an empty
            ' dictionary.
            If (TypeOf nameOrType Is IRunContext.RunInfoType) AndAlso (nameOrType = IRunContext.RunInfoType.Reset) Then
                _runInfo = Nothing
                Return Nothing
            End If

            If _runInfo Is Nothing Then _runInfo = New Dictionary(Of Object, Object)
            ' An unknown key yields Nothing instead of throwing; a string key and a RunInfoType
            ' key are separate entries.
            If _runInfo.ContainsKey(nameOrType) = False Then
                Return Nothing
            End If
            Return _runInfo(nameOrType)
        End Get
        Set(value As Object)
            If (TypeOf nameOrType Is IRunContext.RunInfoType) AndAlso (nameOrType = IRunContext.RunInfoType.Reset) Then
                _runInfo = Nothing
                Exit Property
            End If

            If _runInfo Is Nothing Then _runInfo = New Dictionary(Of Object, Object)
            If _runInfo.ContainsKey(nameOrType) = False Then
                _runInfo.Add(nameOrType, value)
            Else
                _runInfo(nameOrType) = value
            End If
        End Set
    End Property

    Public ReadOnly Property Variable As IVariable Implements IRunContext.Variable
        Get
            ' Built on first use and then reused, so every caller gets the same Variable instance.
            If _variable Is Nothing Then _variable = New Variable(LogHelper)
            Return _variable
        End Get
    End Property

    Public ReadOnly Property Runner As IRunner Implements IRunContext.Runner
        Get
            If _runner Is Nothing Then _runner = New Runner(_log)
            Return _runner
        End Get
    End Property

    Public Sub Log(ByVal level As IRunContext.LogLevel, ByVal message As String) Implements IRunContext.Log
        _log.Log(level, message)
    End Sub
    Public Sub Log(ByVal level As IRunContext.LogLevel, ByVal message As String, ByVal exception As Exception) Implements IRunContext.Log
        _log.Log(level, message, exception)
    End Sub
    Friend ReadOnly Property LogHelper As LogHelper
        Get
            Return _log
        End Get
    End Property


    Public Function PathCompletion(path As String) As String Implements IRunContext.PathCompletion
        ' Remove the ""
        If path.StartsWith(Chr(34)) AndAlso path.EndsWith(Chr(34)) Then
            ' Strips one pair of surrounding double quotes, e.g. a quoted C:\a b\x.txt becomes the
            ' bare path.
            path = path.Substring(1, path.Length - 2)
        End If

        Dim result = path

        Dim startPath As String = RunInfo(IRunContext.RunInfoType.ConfigPath)
        ' Without a configuration path the input comes back unchanged apart from quote removal and
        ' trimming.
        If String.IsNullOrEmpty(startPath) = False Then
            ' If no drive name is in the path use the basic directory
            If IO.Path.GetPathRoot(path).Length <= 1 Then
                ' A root of length 0 or 1 (none, or a lone backslash) counts as relative: e.g.
                ' ConfigPath C:\cfg\run.xml and path \data\a.txt give C:\cfg\data\a.txt.
                result = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(startPath), path.TrimStart("\"c)))
            Else
                ' not File or Directory -> Check just the file in the basic directory
                If IO.File.Exists(path) = False AndAlso IO.Directory.Exists(path) = False Then
                    ' Only the file name in the basic path
                    Dim pathInConfigFolder As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(startPath), IO.Path.GetFileName(path)))
                    ' Replace the path if the file exists there
                    If IO.File.Exists(pathInConfigFolder) Then result = pathInConfigFolder
                End If
            End If
        End If

        ' Trim also removes whitespace that sat just inside the stripped quotes.
        Return result.Trim
    End Function


    Public Function GetActionTypeByGuid(ByVal guid As String) As Type Implements IRunContext.GetActionTypeByGuid
        If String.IsNullOrEmpty(guid) Then Return Nothing
        ' Case-insensitive ordinal match; the first matching action wins and no match yields
        ' Nothing.
        Dim action = QuateTorConfiguration.ActionList.Actions.Where(Function(a) a.Guid.Equals(guid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        Return action?.ActionType
    End Function
End Class
End Namespace
