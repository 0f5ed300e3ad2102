' Stand-in for the CAD host's application object (SolidWorks.Interop.sldworks ISldWorks / SldWorks).
' The host program is not rebuilt: SldWorksClass keeps the open documents in memory, opens and saves
' them as the stand-in's own XML file (ModelDoc2Class) and remembers the user preferences it is given.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Public Delegate Sub DSldWorksEvents_FileNewNotify2EventHandler(NewDoc As Object, DocType As Integer, TemplateName As String)
    Public Delegate Sub DSldWorksEvents_FileOpenPostNotifyEventHandler(FileName As String)

    Partial Public Interface ISldWorks
        ReadOnly Property ActiveDoc As Object
        Property Visible As Boolean
        Property CommandInProgress As Boolean
        Function GetProcessID() As Integer
        Sub ExitApp()
        Function RevisionNumber() As String
        Sub GetBuildNumbers2(ByRef BaseVersion As String, ByRef CurrentVersion As String, ByRef HotFixes As String)
        Function GetDocumentCount() As Integer
        Function GetDocuments() As Object
        Sub CloseDoc(Name As String)
        Function CloseAllDocuments(IncludeUnsaved As Boolean) As Boolean
        Function ActivateDoc2(Name As String, Silent As Boolean, ByRef Errors As Integer) As Object
        Function GetOpenDocument(Name As String) As ModelDoc2
        Function GetOpenDocSpec(FileName As String) As Object
        Function OpenDoc7(Specification As DocumentSpecification) As ModelDoc2
        Function OpenDoc6(FileName As String, Type As Integer, Options As Integer, Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2
        Function GetImportFileData(FileName As String) As Object
        Function LoadFile4(FileName As String, ArgString As String, ImportData As Object, ByRef Errors As Integer) As ModelDoc2
        Function RunMacro2(FilePathName As String, ModuleName As String, ProcedureName As String, Options As Integer, ByRef [Error] As Integer) As Boolean
        Function LoadAddIn(FileName As String) As Integer
        Function GetAddInObject(Clsid As String) As Object
        Function SetUserPreferenceIntegerValue(UserPreferenceValue As Integer, Value As Integer) As Boolean
        Function GetUserPreferenceIntegerValue(UserPreferenceValue As Integer) As Integer
        Sub SetUserPreferenceToggle(UserPreferenceValue As Integer, OnFlag As Boolean)
        Function GetUserPreferenceToggle(UserPreferenceValue As Integer) As Boolean
        Function SetUserPreferenceDoubleValue(UserPreferenceValue As Integer, Value As Double) As Boolean
        Function GetUserPreferenceDoubleValue(UserPreferenceValue As Integer) As Double
        Function Frame() As Object
        Function GetCurrentLanguage() As String
        Function SetAddinCallbackInfo2(ModuleHandle As Long, AddinCallbacks As Object, Cookie As Integer) As Boolean
        Function GetCommandManager(Cookie As Integer) As CommandManager
        Function CreateTaskpaneView2(Bitmap As String, ToolTip As String) As TaskpaneView
        Property FrameLeft As Integer
        Property FrameTop As Integer
        Property FrameWidth As Integer
        Property FrameHeight As Integer
        Property FrameState As Integer
        Function GetUserProgressBar(ByRef ProgressBar As Object) As Boolean
        Function AddMenuItem4(DocType As Integer, Cookie As Integer, MenuItem As String, Position As Integer, MenuCallback As String, MenuEnableMethod As String, HintString As String, BitmapFileName As String) As Integer
        Function RemoveMenu(DocType As Integer, MenuItemString As String, CallbackFcnAndModule As String) As Boolean
        Function AddMenuPopupItem3(DocType As Integer, Cookie As Integer, SelectType As Integer, PopupItemName As String, MenuCallback As String, MenuEnableMethod As String, HintString As String, CustomNames As String) As Integer
        Function RemoveMenuPopupItem2(DocType As Integer, Cookie As Integer, SelectType As Integer, PopupItemName As String, MenuCallback As String, MenuEnableMethod As String, HintString As String, CustomNames As String) As Boolean
        Function AddFileOpenItem3(Cookie As Integer, MethodName As String, Description As String, Extension As String, OptionLabel As String, OptionMethodName As String) As Boolean
        Function RemoveFileOpenItem2(Cookie As Integer, MethodName As String, Description As String, Extension As String) As Boolean
    End Interface

    Partial Public Interface SldWorks
        Inherits ISldWorks
        Event FileNewNotify2 As DSldWorksEvents_FileNewNotify2EventHandler
        Event FileOpenPostNotify As DSldWorksEvents_FileOpenPostNotifyEventHandler
    End Interface

    ''' <summary>The host application. Created by CreateObject("SldWorks.Application"); a running one is found by GetObject.</summary>
    <ProgId("SldWorks.Application"), ComVisible(True)>
    Partial Public Class SldWorksClass
        Implements SldWorks

        ''' <summary>The instances that are running, newest last (what GetObject attaches to).</summary>
        Friend Shared ReadOnly Running As New List(Of SldWorksClass)
        Friend ReadOnly Documents As New List(Of ModelDoc2Class)
        Private ReadOnly _preferences As New Dictionary(Of Integer, Object)
        Private _active As ModelDoc2Class
        Private _exited As Boolean

        Public Event FileNewNotify2 As DSldWorksEvents_FileNewNotify2EventHandler Implements SldWorks.FileNewNotify2
        Public Event FileOpenPostNotify As DSldWorksEvents_FileOpenPostNotifyEventHandler Implements SldWorks.FileOpenPostNotify

        Public Sub New()
            SyncLock Running
                Running.Add(Me)
            End SyncLock
        End Sub

        Private Sub CheckRunning()
            If _exited Then Throw New COMException("The application has exited.", &H800706BA)
        End Sub

        Public ReadOnly Property ActiveDoc As Object Implements ISldWorks.ActiveDoc
            Get
                CheckRunning()
                Return _active
            End Get
        End Property

        Public Property Visible As Boolean Implements ISldWorks.Visible
        Public Property CommandInProgress As Boolean Implements ISldWorks.CommandInProgress

        Public Function GetProcessID() As Integer Implements ISldWorks.GetProcessID
            CheckRunning()
            ' Returns the ID of the process running this stub, unlike SolidWorks, which reports
            ' the ID of its own process.
            Return Process.GetCurrentProcess().Id
        End Function

        Public Sub ExitApp() Implements ISldWorks.ExitApp
            Documents.Clear()
            _active = Nothing
            _exited = True
            SyncLock Running
                Running.Remove(Me)
            End SyncLock
        End Sub

        Public Function RevisionNumber() As String Implements ISldWorks.RevisionNumber
            ' A fixed revision string, whatever is installed, whereas SolidWorks reports the
            ' revision of the running release.
            Return "32.1.0"
        End Function

        Public Sub GetBuildNumbers2(ByRef BaseVersion As String, ByRef CurrentVersion As String, ByRef HotFixes As String) Implements ISldWorks.GetBuildNumbers2
            ' Fixed build strings, read from no installation.
            BaseVersion = "sw2024_SP0"
            CurrentVersion = "sw2024_SP1.0"
            HotFixes = ""
        End Sub

        Public Function GetDocumentCount() As Integer Implements ISldWorks.GetDocumentCount
            CheckRunning()
            Return Documents.Count
        End Function

        Public Function GetDocuments() As Object Implements ISldWorks.GetDocuments
            CheckRunning()
            If Documents.Count = 0 Then Return Nothing
            Return Documents.Cast(Of Object).ToArray()
        End Function

        Friend Function Find(name As String) As ModelDoc2Class
            If String.IsNullOrEmpty(name) Then Return Nothing
            Return Documents.FirstOrDefault(Function(d) String.Equals(d.GetPathName(), name, StringComparison.OrdinalIgnoreCase) OrElse
                                                         String.Equals(d.GetTitle(), name, StringComparison.OrdinalIgnoreCase) OrElse
                                                         String.Equals(IO.Path.GetFileName(d.GetPathName()), name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Sub Close(doc As ModelDoc2Class)
            Documents.Remove(doc)
            doc.RaiseDestroy()
            If _active Is doc Then _active = Documents.LastOrDefault()
        End Sub

        Public Sub CloseDoc(Name As String) Implements ISldWorks.CloseDoc
            Dim doc = Find(Name)
            If doc IsNot Nothing Then Close(doc)
        End Sub

        Public Function CloseAllDocuments(IncludeUnsaved As Boolean) As Boolean Implements ISldWorks.CloseAllDocuments
            For Each doc In Documents.ToArray()
                If IncludeUnsaved OrElse Not doc.GetSaveFlag() Then Close(doc)
            Next
            Return Documents.Count = 0
        End Function

        Public Function ActivateDoc2(Name As String, Silent As Boolean, ByRef Errors As Integer) As Object Implements ISldWorks.ActivateDoc2
            Dim doc = Find(Name)
            Errors = If(doc Is Nothing, 1, 0)
            If doc IsNot Nothing Then _active = doc
            Return doc
        End Function

        Public Function GetOpenDocument(Name As String) As ModelDoc2 Implements ISldWorks.GetOpenDocument
            Return Find(Name)
        End Function

        Public Function GetOpenDocSpec(FileName As String) As Object Implements ISldWorks.GetOpenDocSpec
            Return New DocumentSpecificationClass With {.FileName = FileName, .DocumentType = ModelDoc2Class.TypeOfFile(FileName)}
        End Function

        Public Function OpenDoc7(Specification As DocumentSpecification) As ModelDoc2 Implements ISldWorks.OpenDoc7
            Dim errors As Integer, warnings As Integer
            Dim doc = Open(Specification.FileName, Specification.DocumentType, Specification.ConfigurationName, errors, warnings)
            Specification.Error = errors
            Specification.Warning = warnings
            Return doc
        End Function

        Public Function OpenDoc6(FileName As String, Type As Integer, Options As Integer, Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2 Implements ISldWorks.OpenDoc6
            ' Options is ignored, so flags such as silent or read-only opening change nothing
            ' here, unlike SolidWorks, which honours them.
            Return Open(FileName, Type, Configuration, Errors, Warnings)
        End Function

        ''' <summary>Opens a file of the stand-in's own format; an open document is activated, not opened twice.</summary>
        Private Function Open(fileName As String, type As Integer, configuration As String, ByRef errors As Integer, ByRef warnings As Integer) As ModelDoc2Class
            CheckRunning()
            errors = 0 : warnings = 0
            Dim doc = Find(fileName)
            If doc IsNot Nothing Then
                warnings = swFileLoadWarning_e.swFileLoadWarning_AlreadyOpen
            Else
                If String.IsNullOrEmpty(fileName) OrElse Not IO.File.Exists(fileName) Then
                    errors = swFileLoadError_e.swFileNotFoundError
                    Return Nothing
                End If
                doc = ModelDoc2Class.Load(Me, fileName)
                If doc Is Nothing Then
                    errors = swFileLoadError_e.swInvalidFileTypeError
                    Return Nothing
                End If
                Documents.Add(doc)
                _active = doc
                RaiseEvent FileOpenPostNotify(fileName)
            End If
            If Not String.IsNullOrEmpty(configuration) Then doc.ShowConfiguration2(configuration)
            _active = doc
            Return doc
        End Function

        ''' <summary>A new empty document (what the host's File/New does); raises FileNewNotify2.</summary>
        Public Function NewDocument(TemplateName As String, PaperSize As Integer, Width As Double, Height As Double) As Object
            Dim doc = ModelDoc2Class.Create(Me, ModelDoc2Class.TypeOfFile(TemplateName), "")
            Documents.Add(doc)
            _active = doc
            RaiseEvent FileNewNotify2(doc, doc.GetType(), TemplateName)
            Return doc
        End Function

        ''' <summary>The import options of a STEP file (.step, .stp); other files have none here.</summary>
        Public Function GetImportFileData(FileName As String) As Object Implements ISldWorks.GetImportFileData
            Select Case IO.Path.GetExtension(If(FileName, "")).ToLowerInvariant()
                Case ".step", ".stp"
                    Return New ImportStepDataClass()
            End Select
            Return Nothing
        End Function

        ''' <summary>Imports a foreign file as a new part document named after it.</summary>
        Public Function LoadFile4(FileName As String, ArgString As String, ImportData As Object, ByRef Errors As Integer) As ModelDoc2 Implements ISldWorks.LoadFile4
            CheckRunning()
            If Not IO.File.Exists(FileName) Then
                Errors = swFileLoadError_e.swFileNotFoundError
                Return Nothing
            End If
            Errors = 0
            ' The file's contents are never read and ArgString and ImportData are ignored, so the
            ' new part stays empty; SolidWorks builds the part's geometry from the imported file.
            Dim doc = ModelDoc2Class.Create(Me, swDocumentTypes_e.swDocPART, "")
            doc.Title = IO.Path.GetFileNameWithoutExtension(FileName)
            Documents.Add(doc)
            _active = doc
            Return doc
        End Function

        ''' <summary>The host runs no macros here: a missing file or procedure is reported as the host does.</summary>
        Public Function RunMacro2(FilePathName As String, ModuleName As String, ProcedureName As String, Options As Integer, ByRef [Error] As Integer) As Boolean Implements ISldWorks.RunMacro2
            If Not IO.File.Exists(FilePathName) Then
                [Error] = swRunMacroError_e.swRunMacroError_OpenFileFailed
                Return False
            End If
            If String.IsNullOrEmpty(ProcedureName) Then
                [Error] = swRunMacroError_e.swRunMacroError_InvalidProcname
                Return False
            End If
            [Error] = 0
            Return True
        End Function

        Friend ReadOnly AddIns As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Loads an add-in assembly and registers its ComVisible classes under their Guid.</summary>
        Public Function LoadAddIn(FileName As String) As Integer Implements ISldWorks.LoadAddIn
            If Not IO.File.Exists(FileName) Then Return -1
            For Each t In Reflection.Assembly.LoadFrom(FileName).GetTypes()
                Dim g = t.GetCustomAttributes(GetType(GuidAttribute), False).Cast(Of GuidAttribute).FirstOrDefault()
                If g Is Nothing OrElse Not t.IsClass OrElse AddIns.ContainsKey("{" & g.Value & "}") Then Continue For
                Dim addin = Activator.CreateInstance(t)
                AddIns("{" & g.Value & "}") = addin
                TryCast(addin, swpublished.ISwAddin)?.ConnectToSW(Me, AddIns.Count)
                Dim p = t.GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute).FirstOrDefault()
                If p IsNot Nothing Then AddIns(p.Value) = addin
            Next
            Return 0
        End Function

        Public Function GetAddInObject(Clsid As String) As Object Implements ISldWorks.GetAddInObject
            Dim addin As Object = Nothing
            If Not AddIns.TryGetValue(If(Clsid, ""), addin) Then AddIns.TryGetValue("{" & Clsid & "}", addin)
            Return addin
        End Function

        Public Function SetUserPreferenceIntegerValue(UserPreferenceValue As Integer, Value As Integer) As Boolean Implements ISldWorks.SetUserPreferenceIntegerValue
            ' Any preference number is accepted and True is always returned; SolidWorks returns
            ' False for a preference it cannot set.
            _preferences(UserPreferenceValue) = Value
            Return True
        End Function

        Public Function GetUserPreferenceIntegerValue(UserPreferenceValue As Integer) As Integer Implements ISldWorks.GetUserPreferenceIntegerValue
            Dim v As Object = Nothing
            ' A preference never set through this object reads as 0 (False for toggles, 0.0 for
            ' doubles), not as the host's current setting as in SolidWorks.
            Return If(_preferences.TryGetValue(UserPreferenceValue, v), CInt(v), 0)
        End Function

        Public Sub SetUserPreferenceToggle(UserPreferenceValue As Integer, OnFlag As Boolean) Implements ISldWorks.SetUserPreferenceToggle
            _preferences(-UserPreferenceValue - 1) = OnFlag
        End Sub

        Public Function GetUserPreferenceToggle(UserPreferenceValue As Integer) As Boolean Implements ISldWorks.GetUserPreferenceToggle
            Dim v As Object = Nothing
            Return _preferences.TryGetValue(-UserPreferenceValue - 1, v) AndAlso CBool(v)
        End Function

        Public Function SetUserPreferenceDoubleValue(UserPreferenceValue As Integer, Value As Double) As Boolean Implements ISldWorks.SetUserPreferenceDoubleValue
            _preferences(100000 + UserPreferenceValue) = Value
            Return True
        End Function

        Public Function GetUserPreferenceDoubleValue(UserPreferenceValue As Integer) As Double Implements ISldWorks.GetUserPreferenceDoubleValue
            Dim v As Object = Nothing
            Return If(_preferences.TryGetValue(100000 + UserPreferenceValue, v), CDbl(v), 0)
        End Function

        Private ReadOnly _frame As New FrameClass(Me)
        Private ReadOnly _callbacks As New Dictionary(Of Integer, Object)
        Private ReadOnly _commandManagers As New Dictionary(Of Integer, CommandManagerClass)
        Friend ReadOnly Menus As New List(Of (DocType As Integer, Cookie As Integer, Name As String, Callback As String))
        Public ReadOnly ProgressBar As New UserProgressBarClass()

        Public Function Frame() As Object Implements ISldWorks.Frame
            Return _frame
        End Function

        Public Function GetCurrentLanguage() As String Implements ISldWorks.GetCurrentLanguage
            ' Always "english", unlike SolidWorks, which reports the language its user interface
            ' runs in.
            Return "english"
        End Function

        Public Function SetAddinCallbackInfo2(ModuleHandle As Long, AddinCallbacks As Object, Cookie As Integer) As Boolean Implements ISldWorks.SetAddinCallbackInfo2
            _callbacks(Cookie) = AddinCallbacks
            Return True
        End Function

        Public Function GetCommandManager(Cookie As Integer) As CommandManager Implements ISldWorks.GetCommandManager
            If Not _commandManagers.ContainsKey(Cookie) Then _commandManagers(Cookie) = New CommandManagerClass()
            Return _commandManagers(Cookie)
        End Function

        ''' <summary>The task panes the add-ins created, in order.</summary>
        Public ReadOnly TaskpaneViews As New List(Of TaskpaneViewClass)

        Public Function CreateTaskpaneView2(Bitmap As String, ToolTip As String) As TaskpaneView Implements ISldWorks.CreateTaskpaneView2
            ' Bitmap and ToolTip are ignored and no pane is shown; SolidWorks displays the pane
            ' with that icon and tooltip.
            TaskpaneViews.Add(New TaskpaneViewClass())
            Return TaskpaneViews.Last()
        End Function

        Public Property FrameLeft As Integer Implements ISldWorks.FrameLeft
        Public Property FrameTop As Integer Implements ISldWorks.FrameTop
        Public Property FrameWidth As Integer = 1280 Implements ISldWorks.FrameWidth
        Public Property FrameHeight As Integer = 1024 Implements ISldWorks.FrameHeight
        Public Property FrameState As Integer Implements ISldWorks.FrameState

        Public Function GetUserProgressBar(ByRef ProgressBar As Object) As Boolean Implements ISldWorks.GetUserProgressBar
            ProgressBar = Me.ProgressBar
            Return True
        End Function

        Public Function AddMenuItem4(DocType As Integer, Cookie As Integer, MenuItem As String, Position As Integer, MenuCallback As String, MenuEnableMethod As String, HintString As String, BitmapFileName As String) As Integer Implements ISldWorks.AddMenuItem4
            ' Only doc type, cookie, name and callback are kept; Position, MenuEnableMethod,
            ' HintString and BitmapFileName are dropped, so no enable method is ever called,
            ' unlike SolidWorks.
            Menus.Add((DocType, Cookie, MenuItem, MenuCallback))
            Return Menus.Count
        End Function

        Public Function RemoveMenu(DocType As Integer, MenuItemString As String, CallbackFcnAndModule As String) As Boolean Implements ISldWorks.RemoveMenu
            ' CallbackFcnAndModule is ignored: every entry with this doc type and name is removed,
            ' whatever its callback.
            Return Menus.RemoveAll(Function(m) m.DocType = DocType AndAlso m.Name = MenuItemString) > 0
        End Function

        Public Function AddMenuPopupItem3(DocType As Integer, Cookie As Integer, SelectType As Integer, PopupItemName As String, MenuCallback As String, MenuEnableMethod As String, HintString As String, CustomNames As String) As Integer Implements ISldWorks.AddMenuPopupItem3
            ' SelectType and CustomNames are dropped, so the popup item is stored like a plain
            ' menu item, not tied to a selection type as in SolidWorks.
            Return AddMenuItem4(DocType, Cookie, PopupItemName, -1, MenuCallback, MenuEnableMethod, HintString, "")
        End Function

        Public Function RemoveMenuPopupItem2(DocType As Integer, Cookie As Integer, SelectType As Integer, PopupItemName As String, MenuCallback As String, MenuEnableMethod As String, HintString As String, CustomNames As String) As Boolean Implements ISldWorks.RemoveMenuPopupItem2
            Return RemoveMenu(DocType, PopupItemName, MenuCallback)
        End Function

        Public Function AddFileOpenItem3(Cookie As Integer, MethodName As String, Description As String, Extension As String, OptionLabel As String, OptionMethodName As String) As Boolean Implements ISldWorks.AddFileOpenItem3
            ' Description, OptionLabel and OptionMethodName are dropped; nothing is added to any
            ' File Open dialog, unlike SolidWorks.
            Menus.Add((-1, Cookie, Extension, MethodName))
            Return True
        End Function

        Public Function RemoveFileOpenItem2(Cookie As Integer, MethodName As String, Description As String, Extension As String) As Boolean Implements ISldWorks.RemoveFileOpenItem2
            Return Menus.RemoveAll(Function(m) m.DocType = -1 AndAlso m.Name = Extension) > 0
        End Function

        ''' <summary>What a click on an add-in command does: calls its callback ("RunJob(3)") on the add-in's callback object.</summary>
        Public Function RunCommand(Cookie As Integer, Callback As String) As Object
            Dim m = System.Text.RegularExpressions.Regex.Match(Callback, "^(\w+)(?:\((.*)\))?$")
            Dim args = If(m.Groups(2).Success AndAlso m.Groups(2).Value <> "", {CObj(m.Groups(2).Value)}, New Object() {})
            Return CallByName(_callbacks(Cookie), m.Groups(1).Value, CallType.Method, args)
        End Function

    End Class

End Namespace
