' Reads a VB or C# source file, compiles it in memory with Roslyn and runs one public method of a
' named class from it inside the host's current AppDomain. Run drives the whole path: it validates
' and resolves the settings, parses the file, then reuses an already loaded assembly whose name
' matches the file name plus the MD5 of the text, or compiles and loads a new one. GetAssemblies
' turns the user's Assemblies list into paths that serve both as compile references and as
' assemblies preloaded before the class is instantiated. OnAssemblyResolve is attached only around
' the steps that may bind to assemblies and is always detached afterwards, with the Finally block
' detaching it after the call.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xaml
Imports QuateTor.Interfaces

Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis.VisualBasic

<ActionAttribute("{47584F47-5688-43AD-B3B4-68481C39A3A2}",
                 Name:="RunScript",
                 Title:="RunScriptRoslyn_Title",
                 Description:="RunScript_Description",
                 Category:="Global_Category_Commands",
                 Position:=10,
                 AllowSubAction:=True,
                 UseTimeout:=True)>
Public Class RunScriptRoslyn
    Implements IAction

    ''' <summary>
    ''' Variable references are expanded and the result goes through the host's path completion; the
    ''' extension must be .vb or .cs, case-insensitive, or Run throws before compiling.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("RunScript_File_DisplayName")>
    <Description("RunScriptRoslyn_File_Description")>
    <PropertyOrder(1)>
    <File(FileAttribute.FileDialog.OpenFileDialog, "RunScript_FilePath_DialogTitle", "RunScript_FilePath_DialogFilter")>
    <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.VisualBasicScript,
                  SyntaxEditorAttribute.IoType.FilePath,
                  False,
                  "RunScript_File_DisplayName",
                  "RunScript_FilePath_DialogTitle",
                  "RunScript_FilePath_DialogFilter")>
    <Required>
    Public Property FilePath As String = ""

    ''' <summary>
    ''' Passed to Assembly.CreateInstance, so it must be the full type name, including any namespace
    ''' the script declares, and the class needs a public parameterless constructor.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("RunScript_ClassName_DisplayName")>
    <Description("RunScript_ClassName_Description")>
    <DefaultValue("ScriptClass")>
    <PropertyOrder(2)>
    <Required>
    Public Property ClassName As String = "ScriptClass"

    ''' <summary>
    ''' Looked up with GetMethod(name), so only a public method is found; if the script has
    ''' overloads with this name the lookup throws and the error reaches the caller wrapped as an
    ''' error running the script.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("RunScript_ClassSub_DisplayName")>
    <Description("RunScript_ClassSub_Description")>
    <DefaultValue("Run")>
    <PropertyOrder(3)>
    <Required>
    Public Property ClassSub As String = "Run"

    ''' <summary>
    ''' One entry per line, split on CRLF; GetAssemblies resolves each entry, and the results are
    ''' used both as compile references and as assemblies loaded before the script runs.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("RunScript_Assemblies_DisplayName")>
    <Description("RunScript_Assemblies_Description")>
    <PropertyOrder(4)>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(UITypeEditor))>
    Public Property Assemblies As String = ""

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' These checks test the raw settings; a value that resolves to empty passes here and only
        ' fails later, as a missing file, class or method.
        If String.IsNullOrEmpty(FilePath) Then
            Throw New ApplicationException(My.Resources.Language.RunScript_Msg_FilepathMustBeSubmitted)
        End If
        If String.IsNullOrEmpty(ClassName) Then
            Throw New ApplicationException(My.Resources.Language.RunScript_Msg_ClassNameMustBeSubmitted)
        End If
        If String.IsNullOrEmpty(ClassSub) Then
            Throw New ApplicationException(My.Resources.Language.RunScript_Msg_ProcedureNameMustBeSubmitted)
        End If

        Dim scriptFile As String = context.PathCompletion(context.Variable.Resolve(FilePath))
        Dim scriptClass As String = context.Variable.Resolve(ClassName)
        Dim scriptSub As String = context.Variable.Resolve(ClassSub)

        If Not File.Exists(scriptFile) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_FileNotExists, scriptFile))
        End If


        ' The hash covers only the script text, so changing the Assemblies list or a referenced
        ' DLL does not change the cache key and an already loaded build keeps being reused.
        Dim scriptText As String = File.ReadAllText(scriptFile, Encoding.UTF8)
        Dim scriptHash As String = BuildHash(scriptText)
        Dim useVb As Boolean = True
        Dim tree As SyntaxTree = Nothing

        ' The resolve handler is attached only while parsing and removed right after, so it does
        ' not stay active outside the steps that need it.
        Select Case Path.GetExtension(scriptFile).ToLower()
            Case ".vb"
                AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
                tree = GetSyntaxTree(True, scriptText)
                RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            Case ".cs"
                AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
                tree = GetSyntaxTree(False, scriptText)
                RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
                useVb = False
            Case Else
                Throw New ApplicationException(My.Resources.Language.RunScript_Msg_NonAssistedScript)
        End Select

        ' Computed even when a cached assembly is found, because the resolved paths are also
        ' loaded into the domain before instantiation.
        Dim assembliesPath As List(Of String) = GetAssemblies(scriptFile)
        ' Assembly name and cache key, for example "My Script.vb" gives
        ' "QuateTor.Script.MyScript." followed by 32 hex digits. Only spaces are stripped from
        ' the file name.
        Dim scriptNameSpace As String = $"QuateTor.Script.{Path.GetFileNameWithoutExtension(scriptFile).Replace(" ", "")}.{scriptHash}"
        ' Assemblies cannot be unloaded from an AppDomain, so this lookup finds a build from an
        ' earlier run in the same process, and every edited version of a script adds one more
        ' assembly.
        Dim assemblyScript As Assembly = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.FullName.StartsWith(scriptNameSpace)).FirstOrDefault()
        If (assemblyScript Is Nothing) Then

            ' The fixed references cover the core library, the VB runtime, LINQ, data, XML,
            ' WinForms, drawing, WPF base, XAML and the assembly of IVariable, so scripts can use
            ' the host's context types without listing anything.
            Dim compilation As Compilation = Nothing
            ' Define Compile source code
            Dim sourceTrees As New List(Of SyntaxTree) From {tree}
            ' Define Assembly list
            Dim references As New List(Of MetadataReference) From {
            MetadataReference.CreateFromFile(GetType(Object).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(Uri).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(TimeZoneInfo).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Linq.Enumerable).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Data.DataTable).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Xml.XmlDocument).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Xml.Linq.XElement).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Windows.Forms.Form).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Drawing.Bitmap).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Windows.DependencyProperty).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(XamlReader).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(IVariable).Assembly.Location)
        }
            ' PresentationCore and PresentationFramework are there only where WPF is installed
            ' (not under Mono); without them a script cannot use WPF types.
            Try
                ' Keeping the WPF types in a separate method means a missing assembly is reported
                ' when that method is JIT-compiled, which happens at this call inside the Try
                ' rather than when Run is compiled.
                references.AddRange(GetWpfReferences())
            Catch ex As FileNotFoundException
            End Try

            ' Load Aggiunta Assemblies utente
            If Not String.IsNullOrEmpty(Assemblies) Then
                ' Duplicates are detected by file name only, ignoring case; for example, a user
                ' entry ending in System.Data.dll is skipped because the fixed list already
                ' references that file.
                For Each a As String In assembliesPath
                    If Not references.Where(Function(r) Path.GetFileName(r.Display).Equals(Path.GetFileName(a), StringComparison.OrdinalIgnoreCase)).Any() Then
                        ' An entry GetAssemblies could not locate is still passed as typed, so it
                        ' is opened relative to the process's current directory and an error here
                        ' is not wrapped by the Try below.
                        references.Add(MetadataReference.CreateFromFile(a))
                    End If
                Next
            End If

            ' VB scripts get project-style global imports, so they need no Imports lines for these
            ' namespaces; _MYTYPE set to Windows is the symbol the VB compiler uses to choose
            ' which My members to generate.
            If useVb Then
                Dim importVbList As New List(Of GlobalImport) From {
                GlobalImport.Parse("Microsoft.VisualBasic"),
                GlobalImport.Parse("System"),
                GlobalImport.Parse("System.Collections"),
                GlobalImport.Parse("System.Collections.Generic"),
                GlobalImport.Parse("System.Data"),
                GlobalImport.Parse("System.Diagnostics"),
                GlobalImport.Parse("System.Linq"),
                GlobalImport.Parse("System.Xml.Linq"),
                GlobalImport.Parse("System.Drawing"),
                GlobalImport.Parse("System.Windows.Forms"),
                GlobalImport.Parse("QuateTor.Interfaces")
            }


                Dim definesList = New List(Of KeyValuePair(Of String, Object))() From {
                New KeyValuePair(Of String, Object)("_MYTYPE", "Windows")
            }

                Dim parseVbOp = New VisualBasicParseOptions(languageVersion:=Microsoft.CodeAnalysis.VisualBasic.LanguageVersion.Default, preprocessorSymbols:=definesList)
                Dim optionsVb = New VisualBasicCompilationOptions(
                OutputKind.DynamicallyLinkedLibrary,
                scriptClassName:="Script",
                globalImports:=importVbList,
                parseOptions:=parseVbOp,
                deterministic:=False,
                optimizationLevel:=OptimizationLevel.Debug
                )

                compilation = VisualBasicCompilation.Create(scriptNameSpace, sourceTrees, references, optionsVb)
            Else
                ' The arguments are positional, so their meaning depends on the constructor
                ' overload; no usings are supplied, so a C# script must write its own using
                ' directives, unlike VB scripts.
                Dim optionsCs = New CSharpCompilationOptions(
                OutputKind.DynamicallyLinkedLibrary,
                False, Nothing, Nothing, Nothing, Nothing, OptimizationLevel.Debug,
                False, False, Nothing, Nothing, Nothing, Nothing,
                Platform.AnyCpu, ReportDiagnostic.Default, 4,
                Nothing, True, False, Nothing, Nothing, Nothing, Nothing, Nothing,
                False, Nothing, Nothing)

                compilation = CSharpCompilation.Create(scriptNameSpace, sourceTrees, references, optionsCs)
            End If

            ' EMIT IL 
            Dim stream As New MemoryStream()
            ' Diagnostics joined on failure include warnings as well as errors; the full text
            ' becomes the inner exception's message under a generic script-error message.
            Dim emitResult = compilation.Emit(stream)
            If Not emitResult.Success Then
                Dim failures As String = String.Join(Environment.NewLine, emitResult.Diagnostics.[Select](Function(diag) diag.ToString()))
                Throw New ApplicationException(My.Resources.Language.RunScript_Msg_ErrorInScript, New Exception(failures))
            End If
            ' The assembly is loaded from bytes, so it has no file on disk, and it is found again
            ' by the same name prefix used for the cache lookup.
            AppDomain.CurrentDomain.Load(stream.ToArray())
            assemblyScript = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.FullName.StartsWith(scriptNameSpace)).FirstOrDefault()
        End If

        ' The interfaces assembly and the user assemblies are loaded before instantiation so that
        ' bindings from the byte-loaded script can be satisfied from the domain; failures are
        ' ignored inside LoadAssemblyInAppDomain.
        LoadAssemblyInAppDomain(GetType(IVariable).Assembly.Location)

        For Each assemblyItem As String In assembliesPath
            LoadAssemblyInAppDomain(assemblyItem)
        Next
        ' Exec Code
        Try
            ' The script assembly has no location on disk, so the runtime may not find its
            ' dependencies by probing; the handler answers those requests from assemblies already
            ' loaded.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            Dim classInstance As Object = assemblyScript.CreateInstance(scriptClass)
            RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            If classInstance Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_ClassNotExists, scriptClass))
            End If

            Dim methodToExec As MethodInfo = classInstance.GetType().GetMethod(scriptSub)
            If methodToExec Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_ProcedureNotExists, scriptSub))
            End If

            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            Dim pars As List(Of ParameterInfo) = GetParameterFromMethod(methodToExec)
            RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve

            Dim parametersMethod As New List(Of Object)
            ' Parameter types must match exactly: Run() gets no arguments, Run(v As IVariable) or
            ' Run(v As Object) gets context.Variable, Run(c As IRunContext, o As IRunOptions) gets
            ' both in that order, and three or more parameters throw.
            Select Case pars.Count
                Case 0
                Case 1
                    Dim parType As Type = pars.First().ParameterType
                    If parType IsNot GetType(Object) AndAlso parType IsNot GetType(IVariable) Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_WrongParameterType, scriptSub, parType.ToString()))
                    End If
                    parametersMethod.Add(context.Variable)
                Case 2
                    Dim firstPar As ParameterInfo = pars.First()
                    Dim lastPar As ParameterInfo = pars.Last()
                    Dim firstType As Type = firstPar.ParameterType
                    Dim lastType As Type = lastPar.ParameterType
                    If firstType IsNot GetType(IRunContext) Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_WrongParameter1Type, scriptSub, firstType.ToString()))
                    End If
                    If lastType IsNot GetType(IRunOptions) Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_WrongParameter2Type, scriptSub, lastType.ToString()))
                    End If
                    parametersMethod.Add(context)
                    parametersMethod.Add(options)
                Case Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.RunScript_Msg_WrongParameterCount, scriptSub, pars.Count.ToString()))
            End Select
            ' Left attached for the whole call, so assemblies bound lazily while the script runs
            ' can still be resolved; the Finally block removes it.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            InvokeCall(methodToExec, classInstance, parametersMethod.ToArray())
        Catch ex As Reflection.TargetInvocationException
            Throw ex.InnerException
        Catch ex As ApplicationException
            Throw ex
        Catch ex As Exception
            Throw New ApplicationException(My.Resources.Language.RunScript_Msg_ErrorRunningScript, ex)
        Finally
            Try
                ' Reached on every path, including when the handler was already removed or never
                ' added on this path; removing a handler that is not attached has no effect.
                RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Visibility comes from PresentationCore and Window from PresentationFramework; a
    ''' FileNotFoundException from here is expected where WPF is missing.
    ''' </summary>
    Private Function GetWpfReferences() As List(Of MetadataReference)
        Return New List(Of MetadataReference) From {
            MetadataReference.CreateFromFile(GetType(System.Windows.Visibility).Assembly.Location),
            MetadataReference.CreateFromFile(GetType(System.Windows.Window).Assembly.Location)
        }
    End Function

    Private Function GetSyntaxTree(vb As Boolean, code As String) As SyntaxTree
        Dim tree As SyntaxTree
        ' Parsing only builds syntax and does not throw on bad code; syntax errors are reported
        ' together with the compile errors when Emit fails.
        Dim source As Microsoft.CodeAnalysis.Text.SourceText = Microsoft.CodeAnalysis.Text.SourceText.From(code, Encoding.UTF8, Microsoft.CodeAnalysis.Text.SourceHashAlgorithm.Sha1)
        If vb Then
            tree = VisualBasicSyntaxTree.ParseText(source)
        Else
            tree = Microsoft.CodeAnalysis.CSharp.SyntaxFactory.ParseSyntaxTree(source)
        End If
        Return tree
    End Function

    ''' <summary>
    ''' Only rooted paths are loaded; an entry GetAssemblies left relative is skipped silently. An
    ''' assembly whose simple name, compared case-insensitively, is already loaded is not loaded
    ''' again, even if it is a different version, and every load error is swallowed.
    ''' </summary>
    Private Sub LoadAssemblyInAppDomain(assemblyFile As String)
        Try
            If Path.IsPathRooted(assemblyFile) Then
                Dim assemblyName As String = Path.GetFileNameWithoutExtension(assemblyFile)
                If AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.GetName().Name.ToLower() = assemblyName.ToLower()).FirstOrDefault() Is Nothing Then
                    Assembly.LoadFrom(assemblyFile)
                End If
            End If
        Catch

        End Try
    End Sub
    Private Function GetParameterFromMethod(mi As MethodInfo) As List(Of ParameterInfo)
        Return mi.GetParameters().ToList()
    End Function

    ''' <summary>
    ''' A relative entry such as Helpers.dll is searched in the directory of the assembly containing
    ''' this class, then the script's folder, then the directory of the core library; the first
    ''' existing file wins, and if none exists the entry is kept as typed. Blank lines are skipped
    ''' and identical resulting strings are kept once.
    ''' </summary>
    Private Function GetAssemblies(pathOfScript As String) As List(Of String)
        Dim list As New List(Of String)()
        If Not String.IsNullOrEmpty(Assemblies) Then
            Dim dirOfCommonAssemblies = Path.GetDirectoryName(GetType(System.Object).Assembly.Location)
            Dim uiAssemblies As List(Of String) = Split(Assemblies, vbCrLf).ToList()
            For Each asmPath In uiAssemblies
                If asmPath.Trim().Length > 0 Then
                    If Not Path.IsPathRooted(asmPath) Then
                        ' Relativo alla exe
                        Dim cPath As String = Path.Combine(Path.GetDirectoryName((New Uri(Reflection.Assembly.GetExecutingAssembly().EscapedCodeBase)).LocalPath), asmPath)
                        If File.Exists(cPath) Then
                            asmPath = cPath
                        Else
                            ' RelativoAlloCript
                            cPath = Path.Combine(Path.GetDirectoryName(pathOfScript), asmPath)
                            If File.Exists(cPath) Then
                                asmPath = cPath
                            Else

                                ' Dotnet framework
                                cPath = Path.Combine(dirOfCommonAssemblies, asmPath)
                                If File.Exists(cPath) Then
                                    asmPath = cPath
                                End If
                            End If
                        End If
                    End If
                    If Not list.Contains(asmPath) Then
                        list.Add(asmPath)
                    End If
                End If
            Next
        End If
        Return list
    End Function

    Private Sub InvokeCall(mi As MethodInfo, obj As Object, parameters() As Object)
        ' Any exception from the script arrives as a TargetInvocationException, which Run unwraps.
        mi.Invoke(obj, parameters)
    End Sub

    ' This handler is called only when the common language runtime tries to bind to the assembly and fails.
    Private Function OnAssemblyResolve(sender As Object, args As System.ResolveEventArgs) As System.Reflection.Assembly
        Dim objExecutingAssemblies As Reflection.Assembly = Nothing
        Dim theAssembly As System.Reflection.AssemblyName = New System.Reflection.AssemblyName(args.Name)

        If ((theAssembly.Name = args.Name) = False) Then
            Try
                ' A load failure here is swallowed so that the two fallbacks below can still run.
                objExecutingAssemblies = TryCast(sender, AppDomain)?.Load(theAssembly.Name)
            Catch
            End Try

            If (objExecutingAssemblies Is Nothing) Then
                objExecutingAssemblies = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.FullName = args.Name).FirstOrDefault()
            End If
            If (objExecutingAssemblies Is Nothing) Then
                objExecutingAssemblies = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.GetName().Name = theAssembly.Name).FirstOrDefault()
            End If
        End If

        Return objExecutingAssemblies

    End Function

    Private Function BuildHash(strString As String) As String

        ' MD5 serves only as a cache key for the script text: 16 bytes become 32 uppercase hex
        ' characters.
        Dim hash As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim byteHash As Byte() = hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(strString))

        Dim hashString As New System.Text.StringBuilder
        For Each SingleByte As Byte In byteHash
            ' Hex omits leading zeros, so padding keeps each byte at two characters; for example,
            ' byte 10 gives "A", which is padded to "0A".
            hashString.Append(Hex(SingleByte).PadLeft(2, "0"c))
        Next

        Return hashString.ToString

    End Function
End Class
