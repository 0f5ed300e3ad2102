' Creates a DraftSight application COM object from its ProgID and stores it in a run-context
' variable, where the save action reads it back by the same variable name. StartDs is a second
' start path: it reads the server executable from the registry, launches it, and polls the running
' object table until an entry for the new process appears. ROTHelper wraps the ole32 calls used
' for that polling and also converts between ProgIDs and CLSIDs. Each ROT walk creates its own
' bind context and releases the table, enumerator and context in Finally blocks.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports DraftSight.Interop.dsAutomation
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading

<ActionAttribute("{0C3FABA2-59E8-4254-8CBD-CACDE1848708}", Name:="Open Draftsight",
    Title:="DraftSight_OpenDS_Title", Description:="DraftSight_OpenDS_Description", Category:="Global_Category_DraftSightApplication",
    Position:=1, UseTimeout:=True)>
Public Class OpenDraftSight
  Implements IAction
  ''' <summary>
  ''' ProgID used by CreateObject in Run and as the registry key base in
  ''' GetApplicationPathFromRegistry, where a version suffix may be appended (version 2 gives
  ''' "DraftSight.Application.2").
  ''' </summary>
  Const CClassName As String = "DraftSight.Application"

  ''' <summary>
  ''' Holds the name of the context variable that receives the application, not the application
  ''' itself.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1), DisplayName("Global_DraftSight_DisplayName"), Description("Global_DraftSight_Description"), DefaultValue("DraftSight"), PropertyOrder(1), Variable(True), Required> Public Property DraftSight As String = "DraftSight"

  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    Dim DraftSight As Application
    Try
      ' A cast failure lands in the same Catch as a creation failure, so it is reported through
      ' the same two messages.
      DraftSight = CType(CreateObject(CClassName), Application)
      Thread.Sleep(1500)
    Catch ex As Exception
      ' Only this one HRESULT selects the "not available" message; every other exception,
      ' including a failed cast, is reported as DraftSight missing from the system.
      If (Marshal.GetHRForException(ex) = &H80080005) Then
        Throw New ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_DSProNotAvailable)
      Else
        Throw New ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_NoDSOnSystem)
      End If
    End Try

    ' The local variable DraftSight shadows the property, so Me. is needed to read the variable
    ' name from the property.
    context.Variable.Set(Me.DraftSight, DraftSight)

  End Sub

  ''' <summary>
  ''' Returns Nothing when no registry path is found, the path has no quotes, the process can't be
  ''' started, or no matching ROT entry appears within 180 seconds; DsVersion 0 means the
  ''' unversioned ProgID.
  ''' </summary>
  Public Function StartDs(Optional DsVersion As Integer = 0) As Application
    Dim process As Process = Nothing
    ' A missing CLSID yields "" rather than Nothing, which passes this check and is then rejected
    ' by the length test below.
    Dim ApplicationPath = GetApplicationPathFromRegistry(DsVersion)
    If ApplicationPath IsNot Nothing Then
      ' Start the DraftSight program.
      Dim ParsedPath = ApplicationPath.Split(""""c)
      If ParsedPath.Length < 2 Then Return Nothing
      process = Diagnostics.Process.Start(ParsedPath(1))
      process.PriorityBoostEnabled = True
    End If
    If process Is Nothing Then Return Nothing
    ' The process id is used as the ROT filter text, so only display names containing these digits
    ' as a substring are considered.
    Dim ProcessId As Integer = process.Id

    Try
      Dim MyStopWatch As New Diagnostics.Stopwatch
      MyStopWatch.Start()
      Dim TestApp As Application = Nothing

      While TestApp Is Nothing
        ' With 600 ms sleeps, the loop makes roughly 300 attempts before giving up and returning
        ' Nothing.
        If MyStopWatch.Elapsed.TotalSeconds > 180 Then
          Exit While
        End If
        Try
          ' Keeps ROT entries whose name also contains "draftsight" in any case and takes the
          ' first; First throws when none match, which the Catch turns into another polling round.
          TestApp = CType(ROTHelper.GetActiveObjectList(CStr(ProcessId)).Where(Function(keyvalue) keyvalue.Key.ToLower().Contains("draftsight")).Select(Function(keyvalue) keyvalue.Value).First(), Application)
        Catch ' First won't find DraftSight
          TestApp = Nothing
        End Try
        ' Also runs after a successful lookup, so a found object is returned 600 ms later.
        Thread.Sleep(600)
      End While

      Return TestApp
    Catch
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Follows HKCR\ProgID\Clsid to HKCR\CLSID\{id}\LocalServer32 and returns that key's default
  ''' value, or "" when the CLSID value is missing or empty.
  ''' </summary>
  Private Shared Function GetApplicationPathFromRegistry(Optional Version As Integer = 0) As String
    Try
      Dim Dispatchname As String = OpenDraftSight.CClassName
      If (Version <> 0) Then Dispatchname = Dispatchname & "." & Version

      Dim Clsid As String = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\" + Dispatchname + "\Clsid\", "", "")
      Dim ApplicationPath = ""
      If (Clsid IsNot Nothing AndAlso Clsid.Length > 0) Then
        ApplicationPath = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\CLSID\" + Clsid + "\LocalServer32\", "", "")
      End If
      Return ApplicationPath
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Each enumeration builds its own bind context and releases the ROT, the enumerator and the
  ''' context in Finally, even on exceptions.
  ''' </summary>
  Public Class ROTHelper
#Region "Non public data member"

    <DllImport("ole32.dll")>
    Private Shared Function CreateBindCtx(reserved As Integer, ByRef ppbc As IBindCtx) As Integer
    End Function

    ''' <summary>
    ''' PreserveSig False turns a failing HRESULT into an exception, which ConvertProgIdToClassId
    ''' relies on to try the next call.
    ''' </summary>
    <DllImport("ole32.dll", PreserveSig:=False)>
    Private Shared Sub CLSIDFromProgIDEx(<MarshalAs(UnmanagedType.LPWStr)> ByVal progId As String, ByRef clsid As Guid)
    End Sub

    <DllImport("ole32.dll", PreserveSig:=False)>
    Private Shared Sub CLSIDFromProgID(<MarshalAs(UnmanagedType.LPWStr)> ByVal progId As String, ByRef clsid As Guid)
    End Sub

    ''' <summary>
    ''' Returns the HRESULT instead of throwing, so a failure leaves progId Nothing and
    ''' ConvertClassIdToProgId returns it.
    ''' </summary>
    <DllImport("ole32.dll")>
    Private Shared Function ProgIDFromCLSID(<[In]> ByRef clsid As Guid, <MarshalAs(UnmanagedType.LPWStr)> ByRef lplpszProgID As String) As Integer
    End Function

#End Region

#Region "Public method"
    ''' <summary>
    ''' Convert prog id to class id.
    ''' </summary>
    ''' <param name="progId">The prog id</param>
    ''' <returns>The class id</returns>
    Public Shared Function ConvertProgIdToClassId(ByVal progId As String) As String
      Dim clsid As New Guid

      ' If both lookups throw, the ProgID itself is returned, so GetActiveObject then searches
      ' display names for the ProgID text.
      Try
        CLSIDFromProgIDEx(progId, clsid)
      Catch
        Try
          CLSIDFromProgID(progId, clsid)
        Catch
          Return progId
        End Try
      End Try

      ' Produces the dashed GUID form without braces in upper case; the later search is
      ' case-insensitive anyway.
      Return (clsid.ToString().ToUpper())
    End Function

    ''' <summary>
    ''' Convert class id to prog id.
    ''' </summary>
    ''' <param name="classId">The class id</param>
    ''' <returns>The prog id</returns>
    Public Shared Function ConvertClassIdToProgId(ByVal classId As String) As String
      ' Removes every "!" so input such as "!{GUID}" parses; any other non-GUID text throws from
      ' this constructor, outside the Try.
      Dim clsid As New Guid(classId.Replace("!", ""))
      Dim progId As String = Nothing

      Try
        ProgIDFromCLSID(clsid, progId)
      Catch e As Exception
        Return Nothing
      End Try

      Return progId
    End Function

    ''' <summary>
    ''' Get the active object list.
    ''' </summary>
    ''' <param name="filter">The filter</param>
    ''' <returns>Active object list</returns>
    Public Shared Function GetActiveObjectList(ByVal filter As String) As Dictionary(Of String, Object)
      ' Maps display name to object for each ROT entry containing filter (case-insensitive); a
      ' Nothing or empty filter returns every entry, and a repeated display name keeps the last
      ' object.
      Dim objList As New Dictionary(Of String, Object)
      Dim ptr As New IntPtr
      Dim rot As IRunningObjectTable = Nothing
      Dim enummoniker As IEnumMoniker = Nothing
      Dim monikers As IMoniker() = New IMoniker(1) {}
      Dim context As IBindCtx = Nothing
      Try
        CreateBindCtx(0, context)
        context.GetRunningObjectTable(rot)
        rot.EnumRunning(enummoniker)
        enummoniker.Reset()

        ' Next returns 0 while it fetched a moniker; one is requested per call, so only slot 0 is
        ' used.
        While enummoniker.Next(1, monikers, ptr) = 0
          Try
            Dim str As String = ""
            monikers(0).GetDisplayName(context, Nothing, str)

            If String.IsNullOrEmpty(filter) OrElse str.IndexOf(filter, StringComparison.InvariantCultureIgnoreCase) <> -1 Then
              Dim objval As Object = Nothing
              rot.GetObject(monikers(0), objval)
              objList(str) = objval
            End If
          Finally
            ' Releases each moniker even when GetDisplayName or GetObject throws, though that
            ' exception still ends the enumeration and leaves the method.
            If monikers(0) IsNot Nothing Then
              Marshal.ReleaseComObject(monikers(0))
              monikers(0) = Nothing
            End If
          End Try
        End While
      Finally
        If rot IsNot Nothing Then
          Marshal.ReleaseComObject(rot)
        End If

        If enummoniker IsNot Nothing Then
          Marshal.ReleaseComObject(enummoniker)
        End If

        If context IsNot Nothing Then
          Marshal.ReleaseComObject(context)
        End If
      End Try

      Return objList
    End Function

    ''' <summary>
    ''' Get active object.
    ''' </summary>
    ''' <param name="progId">The prog id</param>
    ''' <returns>The active object if exists in ROT or null</returns>
    Public Shared Function GetActiveObject(ByVal progId As String) As Object
      ' Returns the first ROT object whose display name contains the CLSID string; the Return
      ' inside Try still runs the Finally releases.
      Dim clsid As String = ConvertProgIdToClassId(progId)
      Dim rot As IRunningObjectTable = Nothing
      Dim enumMoniker As IEnumMoniker = Nothing
      Dim context As IBindCtx = Nothing

      Try

        Dim ptr As New IntPtr
        CreateBindCtx(0, context)
        context.GetRunningObjectTable(rot)
        rot.EnumRunning(enumMoniker)
        enumMoniker.Reset()

        Const fetched As Integer = 1

        Dim moniker As IMoniker() = New IMoniker(0) {}

        While enumMoniker.Next(fetched, moniker, ptr) = 0
          Dim monikerClsid As String = ""

          moniker(0).GetDisplayName(context, Nothing, monikerClsid)

          If monikerClsid.IndexOf(clsid, StringComparison.InvariantCultureIgnoreCase) <> -1 Then
            Dim res As Object = Nothing
            rot.GetObject(moniker(0), res)
            ' found it!

            Return res
          End If
        End While

      Finally
        If rot IsNot Nothing Then
          Marshal.ReleaseComObject(rot)
        End If

        If enumMoniker IsNot Nothing Then
          Marshal.ReleaseComObject(enumMoniker)
        End If

        If context IsNot Nothing Then
          Marshal.ReleaseComObject(context)
        End If
      End Try

      Return Nothing
    End Function

#End Region
  End Class
End Class
