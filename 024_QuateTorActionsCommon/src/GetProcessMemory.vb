' Looks up a running process by name or by process ID and writes its working-set size, scaled to
' the chosen unit, into an output variable. Run checks the three required settings, resolves
' variables in the program text and swallows any lookup failure. The output is first set to 0, so
' a process that cannot be found leaves 0 rather than an old value.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<[Action]("{A6DA8B1F-E9D7-4DD9-A825-4C67C8504A7C}", Name:="GetProcessMemory", Title:=NameOf(My.Resources.Language.GetProcessMemory_Title), Description:=NameOf(My.Resources.Language.GetProcessMemory_Description), Category:=NameOf(My.Resources.Language.CommonOther_Category), Position:=3, AllowSubAction:=False)>
Public Class GetProcessMemory
    Implements IAction

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.GetProcessMemory_Program_DisplayName))>
    <Description(NameOf(My.Resources.Language.GetProcessMemory_Program_Description))>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property Programm As String = ""

    ''' <summary>
    ''' Selects how Programm is read: "Name" matches the process name, and "PID" parses it as a
    ''' numeric ID; any other value finds no process.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Options), 2)>
    <DisplayName(NameOf(My.Resources.Language.GetProcessMemory_Type_DisplayName))>
    <Description(NameOf(My.Resources.Language.GetProcessMemory_Type_Description))>
    <DefaultValue("Name")>
    <List(false, false, "Name", "PID")>
    <PropertyOrder(1)>
    Public Property TypeOfProgramm As String = "Name"

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Options), 2)>
    <DisplayName(NameOf(My.Resources.Language.GetProcessMemory_Unit_DisplayName))>
    <Description(NameOf(My.Resources.Language.GetProcessMemory_Unit_Description))>
    <DefaultValue("KByte")>
    <List(false, false, "Byte", "KByte", "MByte", "GByte")>
    <PropertyOrder(2)>
    Public Property Size As String = "KByte"

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Output), 3)>
    <DisplayName(NameOf(My.Resources.Language.GetProcessMemory_MemoryUsage_DisplayName))>
    <Description(NameOf(My.Resources.Language.GetProcessMemory_MemoryUsage_Description))>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Variable As String = ""


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If Variable Is Nothing OrElse Variable.Length = 0 Then
            Throw New System.ApplicationException(My.Resources.Language.ForEachList_Msg_VariableWasNotSubmitted)
        End If

        If Programm Is Nothing OrElse Programm.Length = 0 Then
            Throw New System.ApplicationException(My.Resources.Language.GetProcessMemory_Msg_ProgramNameWasNotSubmitted)
        End If

        If TypeOfProgramm Is Nothing OrElse TypeOfProgramm.Length = 0 Then
            Throw New System.ApplicationException(My.Resources.Language.GetProcessMemory_Msg_TypeWasNotSubmitted)
        End If

        Dim programName As String = context.Variable.Resolve(Programm)
        Dim process As System.Diagnostics.Process = Nothing

        Try
            Select Case TypeOfProgramm
                Case "Name"
                    ' When several processes share the name, only the first one returned is
                    ' measured.
                    Dim processes() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(programName)
                    If processes.Length > 0 Then
                        process = processes(0)
                    End If
                Case "PID"
                    ' CInt throws on non-numeric text, and GetProcessById throws for an ID with no
                    ' running process; both are swallowed below, leaving process Nothing.
                    process = System.Diagnostics.Process.GetProcessById(CInt(programName))
            End Select
        Catch ex As System.Exception
            'Fehler beim Ermitteln des Prozesses
        End Try

        ' Default result, overwritten only when a process was found.
        context.Variable.Set(Variable, 0L)

        If Not process Is Nothing Then
            ' WorkingSet64 is the process's working set in bytes.
            Dim processmemory As Long = process.WorkingSet64

            ' A Size value outside the listed units falls through and leaves the figure in bytes.
            Select Case Me.Size
                Case "Byte"
                    'kein Konvertierung
                Case "KByte"
                    ' The '/' gives a Double that is rounded back into the Long, not truncated:
                    ' 1536 bytes is 1.5 KByte and stores 2, while 2560 bytes is 2.5 and also
                    ' stores 2 (round half to even).
                    processmemory = processmemory / 1024
                Case "MByte"
                    processmemory = processmemory / 1024 / 1024
                Case "GByte"
                    processmemory = processmemory / 1024 / 1024 / 1024
            End Select

            context.Variable.Set(Variable, processmemory)
        End If
    End Sub

End Class
