' Opens a drawing file in a DraftSight instance stored in a run-context variable and makes it the
' active document. The export action in this program works on the active document. The run checks
' the variable name, the stored instance and that the file exists. It then chooses a normal or
' read-only open mode, opens the file with the default encoding and activates the result.
Imports System.ComponentModel
Imports QuateTor.Interfaces
<Action("{536DC5FE-1C3D-4876-AA9E-C48B14BAFB00}",
    Name:="Open Draftsight Document",
    Title:="DraftSight_OpenDSDoc_Title",
    Description:="DraftSight_OpenDSDoc_Description",
    Category:="Global_Category_DraftSightDocument", Position:=1,
    UseTimeout:=True)>
Public Class OpenDraftSightDocument
    Implements IAction

    ''' <inheritdoc cref="CDraftSight" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_DraftSight_DisplayName")>
    <Description("Global_DraftSight_Description")>
    <DefaultValue("DraftSight")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property DraftSight As String = "DraftSight"


    ''' <inheritdoc cref="CDocumentPath" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("DraftSight_OpenDSDoc_DocumentPath_DisplayName")>
    <Description("DraftSight_OpenDSDoc_DocumentPath_Description")>
    <PropertyOrder(2)>
    <Variable>
    <Required>
    Public Property DocumentPath As String

    ''' <inheritdoc cref="COpenReadOnly" />
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("DraftSight_OpenDSDoc_ReadOnly_DisplayName")>
    <Description("DraftSight_OpenDSDoc_ReadOnly_Description")>
    <DefaultValue(False)>
    <PropertyOrder(1)>
    Public Property OpenReadOnly As Boolean


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' The property holds a variable name; an empty name fails before the lookup.
        If (Me.DraftSight Is Nothing OrElse Me.DraftSight.Length = 0) Then
            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable, Me.DraftSight))
        End If
        Dim DS_instance As Global.DraftSight.Interop.dsAutomation.Application = context.Variable.Get(Me.DraftSight)
        If (DS_instance Is Nothing) Then
            Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable)
        End If
        ' DocumentPath may contain variables, which are resolved before the existence check.
        Dim path As String = context.Variable.Resolve(DocumentPath)
        'Nach Log (Info) OpenReadOnly, Path und OutputPath
        If (IO.File.Exists(path) = False) Then
            ' A path that does not exist on disk fails before DraftSight is asked to open
            ' anything.
            Throw New System.ApplicationException(String.Format(My.Resources.Language.DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound))
        End If
        ' Normal mode is the default; read-only is used only when OpenReadOnly is set.
        Dim readOnly_e As Global.DraftSight.Interop.dsAutomation.dsDocumentOpenOption_e = Global.DraftSight.Interop.dsAutomation.dsDocumentOpenOption_e.dsDocumentOpenNormal
        If (Me.OpenReadOnly = True) Then
            readOnly_e = Global.DraftSight.Interop.dsAutomation.dsDocumentOpenOption_e.dsDocumentOpenReadOnly
        End If
        Dim DS_Document As Global.DraftSight.Interop.dsAutomation.Document = DS_instance.OpenDocument2(path, readOnly_e, Global.DraftSight.Interop.dsAutomation.dsEncoding_e.dsEncodingDefault)

        ' A Nothing result from OpenDocument2 is treated as an open failure.
        If (DS_Document Is Nothing) Then
            Throw New System.ApplicationException(My.Resources.Language.DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeOpened)
        End If

        ' Activation makes this document the one that later GetActiveDocument calls return.
        DS_Document.Activate()

    End Sub

End Class
