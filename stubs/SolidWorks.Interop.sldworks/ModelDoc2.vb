' Stand-in for the CAD host's document (SolidWorks.Interop.sldworks IModelDoc2 / ModelDoc2).
' A document is kept as a small XML of the stand-in's own, which the host opens and saves:
'   <Document Type="1" ActiveConfiguration="Default">
'     <Property Name="" Type="30" Value=""/>            file custom properties
'     <Configuration Name="Default"> <Property .../> </Configuration>
'     <Component Name="Part1-1" Path="..." Suppression="2"/>   (assemblies, may nest)
'     <Sheet Name="Sheet1"> <View Name="" Document="" Configuration=""/> </Sheet>   (drawings)
'     <Layer Name="" Visible="true"/>   <Feature Name="" Type="" Error="1"/>
'   </Document>
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    ' The host's event handlers return an Integer; Visual Basic events take Sub delegates (a Function handler still binds).
    Public Delegate Sub DocFileNotifyEventHandler(FileName As String)
    Public Delegate Sub DocFileSavePostNotifyEventHandler(saveType As Integer, FileName As String)
    Public Delegate Sub DocDestroyNotify2EventHandler(DestroyType As Integer)

    ''' <summary>The events every document raises (PartDoc, AssemblyDoc and DrawingDoc inherit them).</summary>
    Public Interface DocEvents
        Event FileSaveNotify As DocFileNotifyEventHandler
        Event FileSaveAsNotify2 As DocFileNotifyEventHandler
        Event FileSavePostNotify As DocFileSavePostNotifyEventHandler
        Event AutoSaveNotify As DocFileNotifyEventHandler
        Event DestroyNotify2 As DocDestroyNotify2EventHandler
    End Interface

    Partial Public Interface IModelDoc2
        Shadows Function [GetType]() As Integer
        Function GetPathName() As String
        Function GetTitle() As String
        Function GetSaveFlag() As Boolean
        Function ForceRebuild3(TopOnly As Boolean) As Boolean
        Function Save3(Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean
        Sub ClearSelection2(All As Boolean)
        Sub ViewZoomtofit2()
        Function ShowConfiguration2(ConfigurationName As String) As Boolean
        Function GetConfigurationNames() As Object
        Function GetConfigurationCount() As Integer
        Function GetConfigurationByName(Name As String) As Object
        Function GetActiveConfiguration() As Object
        ReadOnly Property ConfigurationManager As ConfigurationManager
        ReadOnly Property SelectionManager As Object
        ReadOnly Property FeatureManager As FeatureManager
        ReadOnly Property Extension As ModelDocExtension
        Function GetLayerManager() As Object
    End Interface

    Partial Public Interface ModelDoc2
        Inherits IModelDoc2
    End Interface

    Partial Public MustInherit Class ModelDoc2Class
        Implements ModelDoc2, DocEvents

        Friend ReadOnly App As SldWorksClass
        Friend ReadOnly Xml As XElement
        Friend Title As String
        Private _path As String
        Private _dirty As Boolean
        Friend ReadOnly Selection As New SelectionMgrClass()
        Friend ReadOnly Tables As New List(Of BomTableAnnotationClass)

        Public Event FileSaveNotify As DocFileNotifyEventHandler Implements DocEvents.FileSaveNotify
        Public Event FileSaveAsNotify2 As DocFileNotifyEventHandler Implements DocEvents.FileSaveAsNotify2
        Public Event FileSavePostNotify As DocFileSavePostNotifyEventHandler Implements DocEvents.FileSavePostNotify
        Public Event AutoSaveNotify As DocFileNotifyEventHandler Implements DocEvents.AutoSaveNotify
        Public Event DestroyNotify2 As DocDestroyNotify2EventHandler Implements DocEvents.DestroyNotify2

        Protected Sub New(app As SldWorksClass, xml As XElement, path As String)
            Me.App = app
            Me.Xml = xml
            _path = If(path, "")
            Title = IO.Path.GetFileName(_path)
        End Sub

        Friend Shared Function TypeOfFile(fileName As String) As Integer
            Select Case IO.Path.GetExtension(If(fileName, "")).ToLowerInvariant()
                Case ".sldprt", ".prtdot" : Return swDocumentTypes_e.swDocPART
                Case ".sldasm", ".asmdot" : Return swDocumentTypes_e.swDocASSEMBLY
                Case ".slddrw", ".drwdot" : Return swDocumentTypes_e.swDocDRAWING
            End Select
            Return swDocumentTypes_e.swDocNONE
        End Function

        Friend Shared Function Create(app As SldWorksClass, type As Integer, path As String, Optional xml As XElement = Nothing) As ModelDoc2Class
            If xml Is Nothing Then
                xml = New XElement("Document", New XAttribute("Type", type))
                If type = swDocumentTypes_e.swDocDRAWING Then
                    xml.Add(New XElement("Sheet", New XAttribute("Name", "Sheet1")))
                Else
                    xml.Add(New XElement("Configuration", New XAttribute("Name", "Default")))
                End If
            End If
            Select Case type
                Case swDocumentTypes_e.swDocASSEMBLY : Return New AssemblyDocClass(app, xml, path)
                Case swDocumentTypes_e.swDocDRAWING : Return New DrawingDocClass(app, xml, path)
                Case Else : Return New PartDocClass(app, xml, path)
            End Select
        End Function

        ''' <summary>Reads a file of the stand-in's format; anything else gives Nothing.</summary>
        Friend Shared Function Load(app As SldWorksClass, path As String) As ModelDoc2Class
            Dim xml As XElement
            Try
                xml = XElement.Load(path)
            Catch ex As Exception
                Return Nothing
            End Try
            If xml.Name.LocalName <> "Document" Then Return Nothing
            Dim type As Integer = CInt(Val(xml.Attribute("Type")?.Value))
            If type = 0 Then type = TypeOfFile(path)
            Return Create(app, type, path, xml)
        End Function

        Friend Sub Touch()
            _dirty = True
        End Sub

        Friend Sub RaiseDestroy()
            RaiseEvent DestroyNotify2(swDestroyNotifyType_e.swDestroyNotifyDestroy)
        End Sub

        Public MustOverride Shadows Function [GetType]() As Integer Implements IModelDoc2.GetType

        Public Function GetPathName() As String Implements IModelDoc2.GetPathName
            Return _path
        End Function

        Public Function GetTitle() As String Implements IModelDoc2.GetTitle
            Return If(String.IsNullOrEmpty(Title), "Document" & (App.Documents.IndexOf(Me) + 1), Title)
        End Function

        Public Function GetSaveFlag() As Boolean Implements IModelDoc2.GetSaveFlag
            Return _dirty
        End Function

        ''' <summary>
        ''' Nothing is rebuilt here, and TopOnly is ignored. The result is False exactly when some
        ''' Feature element has an Error attribute, whereas the host regenerates the model and
        ''' reports whether that succeeded.
        ''' </summary>
        Public Function ForceRebuild3(TopOnly As Boolean) As Boolean Implements IModelDoc2.ForceRebuild3
            Return Not Xml.Descendants("Feature").Any(Function(f) f.Attribute("Error") IsNot Nothing)
        End Function

        ''' <summary>
        ''' Options is ignored here; the only outputs are the Errors and Warnings codes.
        ''' </summary>
        Public Function Save3(Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean Implements IModelDoc2.Save3
            Warnings = 0
            If String.IsNullOrEmpty(_path) Then
                Errors = swFileSaveError_e.swFileNameEmpty
                Return False
            End If
            RaiseEvent FileSaveNotify(_path)
            Return WriteTo(_path, swFileSaveTypes_e.swFileSave, Errors)
        End Function

        ''' <summary>Writes the document or exports it, by the extension of the file name.</summary>
        Friend Function SaveAs(fileName As String, options As Integer, ByRef errors As Integer) As Boolean
            errors = 0
            Dim ext = IO.Path.GetExtension(fileName).ToLowerInvariant()
            Try
                If TypeOfFile(fileName) <> 0 Then
                    RaiseEvent FileSaveAsNotify2(fileName)
                    Dim copy = (options And swSaveAsOptions_e.swSaveAsOptions_Copy) <> 0
                    If Not WriteTo(fileName, If(copy, swFileSaveTypes_e.swFileSaveAsCopy, swFileSaveTypes_e.swFileSaveAs), errors) Then Return False
                    If Not copy Then
                        _path = fileName
                        Title = IO.Path.GetFileName(fileName)
                    End If
                    Return True
                End If
                Export.Write(Me, fileName, ext)
                Return True
            Catch ex As Exception
                errors = swFileSaveError_e.swGenericSaveError
                Return False
            End Try
        End Function

        Private Function WriteTo(fileName As String, saveType As Integer, ByRef errors As Integer) As Boolean
            Try
                Xml.SetAttributeValue("Type", [GetType]())
                Xml.Save(fileName)
            Catch ex As Exception
                errors = swFileSaveError_e.swGenericSaveError
                Return False
            End Try
            errors = 0
            If saveType <> swFileSaveTypes_e.swFileSaveAsCopy Then _dirty = False
            RaiseEvent FileSavePostNotify(saveType, fileName)
            Return True
        End Function

        Public Sub ClearSelection2(All As Boolean) Implements IModelDoc2.ClearSelection2
            Selection.Items.Clear()
        End Sub

        ''' <summary>
        ''' This body is empty, unlike the host, which zooms the active view to fit the model.
        ''' </summary>
        Public Sub ViewZoomtofit2() Implements IModelDoc2.ViewZoomtofit2
        End Sub

        Friend Function ConfigElement(name As String) As XElement
            Return Xml.Elements("Configuration").FirstOrDefault(Function(c) String.Equals(c.Attribute("Name")?.Value, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ShowConfiguration2(ConfigurationName As String) As Boolean Implements IModelDoc2.ShowConfiguration2
            Dim c = ConfigElement(ConfigurationName)
            If c Is Nothing Then Return False
            Xml.SetAttributeValue("ActiveConfiguration", c.Attribute("Name").Value)
            Return True
        End Function

        Public Function GetConfigurationNames() As Object Implements IModelDoc2.GetConfigurationNames
            Dim names = Xml.Elements("Configuration").Select(Function(c) c.Attribute("Name").Value).ToArray()
            Return If(names.Length = 0, Nothing, names)
        End Function

        Public Function GetConfigurationCount() As Integer Implements IModelDoc2.GetConfigurationCount
            Return Xml.Elements("Configuration").Count()
        End Function

        Public Function GetConfigurationByName(Name As String) As Object Implements IModelDoc2.GetConfigurationByName
            Dim c = ConfigElement(Name)
            Return If(c Is Nothing, Nothing, New ConfigurationClass(Me, c))
        End Function

        Public Function GetActiveConfiguration() As Object Implements IModelDoc2.GetActiveConfiguration
            Dim c = If(ConfigElement(Xml.Attribute("ActiveConfiguration")?.Value), Xml.Elements("Configuration").FirstOrDefault())
            Return If(c Is Nothing, Nothing, New ConfigurationClass(Me, c))
        End Function

        Public ReadOnly Property ConfigurationManager As ConfigurationManager Implements IModelDoc2.ConfigurationManager
            Get
                Return New ConfigurationManagerClass(Me)
            End Get
        End Property

        Public ReadOnly Property SelectionManager As Object Implements IModelDoc2.SelectionManager
            Get
                Return Selection
            End Get
        End Property

        Public ReadOnly Property FeatureManager As FeatureManager Implements IModelDoc2.FeatureManager
            Get
                Return New FeatureManagerClass(Me)
            End Get
        End Property

        Public ReadOnly Property Extension As ModelDocExtension Implements IModelDoc2.Extension
            Get
                Return New ModelDocExtensionClass(Me)
            End Get
        End Property

        Public Function GetLayerManager() As Object Implements IModelDoc2.GetLayerManager
            Return New LayerMgrClass(Me)
        End Function

    End Class

End Namespace
