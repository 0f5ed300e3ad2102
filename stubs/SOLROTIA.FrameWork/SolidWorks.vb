' Stand-in for the maker framework's CAD host helpers (SOLROTIA.FrameWork.SolidWorks: Application, Addin,
' SwxPropertyEditor, CustomProperty), written from their callers: start and stop the host, find an
' add-in, read a custom property of a file through the host.
Imports SolidWorks.Interop.sldworks

Namespace SOLROTIA.FrameWork.SolidWorks

    ''' <summary>Starts and stops the CAD host.</summary>
    Public NotInheritable Class Application

        ''' <summary>Starts the host (major version, 0 = the registered one) with the add-ins registered with it
        ''' (HKLM\SOFTWARE\SolidWorks\AddIns\{class id}, the file by the class's COM registration) and makes it visible.</summary>
        Public Shared Function Start(version As UInt16) As SldWorks
            Dim swApp = TryCast(RunningObjects.CreateObject(If(version = 0, "SldWorks.Application", "SldWorks.Application." & version)), SldWorks)
            If swApp Is Nothing Then Return Nothing
            Using registered = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\AddIns")
                For Each clsid In If(registered?.GetSubKeyNames(), New String() {})
                    Dim file = Addin.GetPathToClassDll(clsid)
                    If file IsNot Nothing Then swApp.LoadAddIn(file)
                Next
            End Using
            swApp.Visible = True
            Return swApp
        End Function

        ''' <summary>Ends one host (the stand-in host lives in this process: there is no host process to wait for).</summary>
        Public Shared Sub StopSingleSwx(swApp As SldWorks, waitSeconds As Integer, showMessage As Boolean)
            If swApp IsNot Nothing Then swApp.ExitApp()
        End Sub

        ''' <summary>Ends every running host.</summary>
        Public Shared Sub StopAllSwx(waitSeconds As Long, showMessage As Boolean)
            Do
                Dim swApp As SldWorks
                Try
                    swApp = TryCast(RunningObjects.GetObject(, "SldWorks.Application"), SldWorks)
                Catch ex As Exception
                    Exit Do
                End Try
                If swApp Is Nothing Then Exit Do
                StopSingleSwx(swApp, CInt(waitSeconds), showMessage)
            Loop
        End Sub

    End Class

    ''' <summary>Finds the object of a CAD host add-in.</summary>
    Public NotInheritable Class Addin

        Public Enum LoadAddinError
            NoError = 0
            AddinNotFound = 1
            AddinNotLoaded = 2
            AlreadyLoaded = 3
        End Enum

        ''' <summary>The add-in object by its ProgId or class id; the host loads a registered add-in on demand.</summary>
        Public Shared Function GetAddin(progId As String, swApp As SldWorks, ByRef loadError As LoadAddinError) As Object
            If swApp Is Nothing Then
                loadError = LoadAddinError.AddinNotLoaded
                Return Nothing
            End If
            Dim addin = swApp.GetAddInObject(progId)
            If addin IsNot Nothing Then
                loadError = LoadAddinError.AlreadyLoaded
                Return addin
            End If
            Dim file = If(GetPathToAddinDll(progId), GetPathToClassDll(progId))
            If file IsNot Nothing AndAlso swApp.LoadAddIn(file) = 0 Then addin = swApp.GetAddInObject(progId)
            loadError = If(addin IsNot Nothing, LoadAddinError.NoError, If(file Is Nothing, LoadAddinError.AddinNotFound, LoadAddinError.AddinNotLoaded))
            Return addin
        End Function

    End Class

    ''' <summary>A custom property of a file: the file, the property's name and its configuration ("" = the file's own).</summary>
    Public Class CustomProperty

        Public ReadOnly Property FilePath As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property Configuration As String

        Public Sub New(filePath As String, name As String, configuration As String)
            Me.FilePath = filePath
            Me.Name = name
            Me.Configuration = If(configuration, "")
        End Sub

    End Class

    ''' <summary>Reads custom properties of a file through the running host (the file is opened or activated).</summary>
    Public Class SwxPropertyEditor

        Private ReadOnly _swApp As SldWorks

        Public Sub New(swApp As SldWorks)
            _swApp = swApp
        End Sub

        Private Sub GetValue(prop As CustomProperty, ByRef value As String, ByRef resolved As String)
            Dim spec As DocumentSpecification = _swApp.GetOpenDocSpec(prop.FilePath)
            spec.Silent = True
            Dim doc As ModelDoc2 = _swApp.OpenDoc7(spec)
            If doc Is Nothing Then Throw New ApplicationException($"'{prop.FilePath}' could not be opened ({spec.Error}).")
            Dim manager = doc.Extension.CustomPropertyManager(If(doc.GetType() = 3, "", prop.Configuration))
            If manager Is Nothing Then Throw New ApplicationException($"The configuration '{prop.Configuration}' does not exist.")
            If Not manager.Get4(prop.Name, False, value, resolved) Then Throw New ApplicationException($"The property '{prop.Name}' does not exist.")
        End Sub

        Public Function ReadProperty(prop As CustomProperty) As String
            Dim value As String = "", resolved As String = ""
            GetValue(prop, value, resolved)
            Return value
        End Function

        Public Function ReadEvaluatedProperty(prop As CustomProperty) As String
            Dim value As String = "", resolved As String = ""
            GetValue(prop, value, resolved)
            Return resolved
        End Function

    End Class

End Namespace
