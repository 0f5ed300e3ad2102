Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

' The running half of ChangeLayerVisibleState: shows or hides a layer of the active document.
Partial Public Class ChangeLayerVisibleState

    ''' <summary>
    ''' The checks run in turn: variable name, variable value, its type, active document, resolved
    ''' layer name and layer. Each failure raises its own message, and only when all pass is the
    ''' layer's Visible set to Show.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        Dim swApp As SldWorks = TryCast(context.Variable.Get(SolidWorks), SldWorks)
        If swApp Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))

        Dim swDoc As ModelDoc2 = swApp.ActiveDoc
        If swDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

        Dim layerName As String = context.Variable.Resolve(Name)
        If String.IsNullOrEmpty(layerName) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)
        ' The layer is looked up by the name after variables are resolved. A missing layer comes
        ' back as Nothing and is reported with that resolved name.
        Dim swLayer As Layer = CType(swDoc.GetLayerManager(), LayerMgr).GetLayer(layerName)
        If swLayer Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.ChangeLayerVisibleState_Msg_LayerNotFound, layerName))
        swLayer.Visible = Show
    End Sub

End Class
