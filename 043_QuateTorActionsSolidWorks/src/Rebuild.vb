' Forces a rebuild of the document active in a running SolidWorks session. Run takes the SldWorks
' object from the context variable named by SolidWorks and rejects a missing variable, an empty
' variable or a wrong type. It then calls ForceRebuild3 on the active document and fails when no
' document is open or the rebuild reports failure.
Imports System.ComponentModel

Imports QuateTor.Interfaces


Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks


<ActionAttribute("{C65E9C54-D3A9-43B9-B6C0-8C9A876EFFE1}", Name:="RebuildDocument" _
    , Title:=NameOf(My.Resources.Language.RebuildDocument_Title) _
    , Category:=NameOf(My.Resources.Language.Global_Category_SolidWorksDocument) _
    , Description:=NameOf(My.Resources.Language.RebuildDocument_Description) _
    , Position:=21 _
    , UseTimeout:=True _
    )>
Public Class Rebuild
    Implements IAction

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.Global_SolidWorks_DisplayName)),
    Description(NameOf(My.Resources.Language.Global_SolidWorks_Description)),
    PropertyOrder(1),
    Variable(),
    [Required],
    DefaultValue("SOLIDWORKS")>
    Public Property [SolidWorks] As [String] = "SOLIDWORKS"

    ''' <summary>
    ''' Passed straight to ForceRebuild3; True limits the rebuild to the top level, False rebuilds
    ''' all levels.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Options), 2), DisplayName(NameOf(My.Resources.Language.RebuildDocument_JustTopArea_DisplayName)),
    Description(NameOf(My.Resources.Language.RebuildDocument_JustTopArea_Description)),
    PropertyOrder(1),
    DefaultValue(True)>
    Public Property [TopOnly] As Boolean = True


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
        Dim swApp As SldWorks
        Try
            ' A value that is not SldWorks makes DirectCast throw, which is reported as a missing
            ' SolidWorks object in the variable.
            swApp = DirectCast(context.Variable.Get(SolidWorks), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End Try

        Dim swModel As ModelDoc2

        swModel = swApp.ActiveDoc
        If (swModel Is Nothing) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)
        ' ForceRebuild3 returns False when the rebuild fails; that result becomes an exception, so
        ' the action never ends silently on a failed rebuild.
        If Not swModel.ForceRebuild3(TopOnly) Then Throw New ApplicationException(My.Resources.Language.RebuildDocument_Msg_ErrorRebuildingDocument)

    End Sub

End Class
