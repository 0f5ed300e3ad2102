' Reads the configuration names of a SolidWorks part or assembly and stores them as a List(Of
' String) in the output variable named by Configurations. The file path is resolved from the
' workflow variables, and the document is opened through Util. It is closed in Finally once the
' names are copied. Drawings, other file types, or a document that fails to open leave the list
' empty, and the list is still written.
Imports QuateTor.Interfaces
Imports QuateTor.Actions.DocumentManager.My.Resources
Imports System.ComponentModel
Imports SolidWorks.Interop.swdocumentmgr

<Action("{5FB7D176-8DD2-4311-9259-5EE0364F4B96}", Name:="GetConfigurations",
    Title:="GetConfigurations_Title", Description:="GetConfigurations_Description", Category:="DocumentManager_Category", UseTimeout:=True, Position:=0)>
Public Class GetConfigurations_DocMgr
    Implements IAction

    ''' <summary>
    ''' Both start empty rather than Nothing, so Run's empty checks cover unset inputs.
    ''' </summary>
    Public Sub New()
        Me.SolidWorksFile = ""
        Me.Configurations = ""
    End Sub

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorksFile_DisplayName")>
    <Description("Global_SolidWorksFile_DisplayName")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required>
    Public Property SolidWorksFile As String

    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("GetConfigurations_Configurations_DisplayName")>
    <Description("GetConfigurations_Configurations_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property Configurations As String

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim swxFile As String
        Dim configResult As List(Of String)
        With context.Variable
            swxFile = .Resolve(SolidWorksFile)
        End With


        If String.IsNullOrEmpty(swxFile) Then
            Throw New ApplicationException(Language.Global_Msg_NoVariableForSolidWorksFile)
        End If
        ' Configurations is used directly as the target variable name, not resolved, so it must be
        ' set before anything is opened.
        If Me.Configurations Is Nothing OrElse Me.Configurations.Length = 0 Then
            Throw New ApplicationException(Language.Global_Msg_NoVariable)
        End If

        Dim docMgrUtil As New Util()
        Dim configMgr As SwDMConfigurationMgr

        configResult = New List(Of String)

        Select Case docMgrUtil.GetDocumentType(swxFile)
            Case SwDmDocumentType.swDmDocumentAssembly, SwDmDocumentType.swDmDocumentPart
                Dim doc As SwDMDocument = docMgrUtil.GetDocument(swxFile, True)
                If Not doc Is Nothing Then
                    Try
                        ' SW config manager is needed to check for configuration specifics.
                        configMgr = doc.ConfigurationManager
                        configResult.AddRange(configMgr.GetConfigurationNames())
                    Catch ex As Exception
                        Throw ex
                    Finally
                        doc.CloseDoc()
                    End Try
                End If
        End Select

        ' Reached on every path that throws nothing, so callers get a list, possibly empty.
        context.Variable.Set(Me.Configurations, configResult)

        Return
    End Sub

End Class
