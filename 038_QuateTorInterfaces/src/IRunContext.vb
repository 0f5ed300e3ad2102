Public Interface IRunContext


    ''' <summary>
    ''' Off is 0, and the other levels rise in severity up to Fatal (6).
    ''' </summary>
    Enum LogLevel
        Off
        Trace
        Debug
        Info
        Warn
        [Error]
        Fatal
        ' Names of other versions of this contract, each an alias of the level it means
        Information = Info
        Notice = Info
        Normal = Info
        Success = Info
        LogSimple = Info
        TimeStamp = Info
        Minor = Debug
        Verbose = Trace
        Warning = Warn
        LogWarning = Warn
        Err = [Error]
        Errors = [Error]
        Exception = [Error]
        Critical = Fatal
    End Enum


    Enum RunInfoType
        ''' <summary>
        ''' CLEAR is -1, so RunGUID starts at 0 and JobFile is 3.
        ''' </summary>
        CLEAR = -1
        RunGUID
        StartTime
        Parameter
        JobFile
        Client = Parameter
        ' Names of other versions of this contract, each an alias of the entry it means
        Reset = CLEAR
        JobID = RunGUID
        RunID = RunGUID
        JobStart = StartTime
        RunStart = StartTime
        RunStartTime = StartTime
        ConfigPath = JobFile
        JobPath = JobFile
        RunFileName = JobFile
    End Enum

    ReadOnly Property Runner As IRunner
    ReadOnly Property Variable As IVariable

    ''' <summary>
    ''' Two default properties overloaded by key type: string keys can be read and written, and enum
    ''' keys are read-only.
    ''' </summary>
    Default Property RunInfo(ByVal name As String) As Object
    Default ReadOnly Property RunInfo(ByVal type As RunInfoType) As Object


    Function PathCompletion(ByVal path As String) As String

    Function GetActionTypeByGuid(ByVal guid As String) As Type

    Sub Log(ByVal level As LogLevel, ByVal message As String)
    Sub Log(ByVal level As LogLevel, ByVal message As String, ByVal exception As Exception)


End Interface
