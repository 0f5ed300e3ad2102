Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

' The running half of GetComponents: lists the components of the active assembly as a result table.
Partial Public Class GetComponents

    ''' <summary>
    ''' Fails with its own message for an empty variable name, an empty variable, a value that is
    ''' not SldWorks, no active document, or a document that is not an assembly. Otherwise it stores
    ''' a new table in the variable named by Components.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        Dim swApp As SldWorks = TryCast(context.Variable.Get(SolidWorks), SldWorks)
        If swApp Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))

        Dim swDoc As ModelDoc2 = swApp.ActiveDoc
        If swDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)
        Dim swAssembly As AssemblyDoc = TryCast(swDoc, AssemblyDoc)
        If swAssembly Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAssembly)

        ' The table has one row per component: its name, file path, referenced configuration and
        ' whether it is suppressed.
        Dim table As New DataTable("Components")
        table.Columns.Add("Name", GetType(String))
        table.Columns.Add("Path", GetType(String))
        table.Columns.Add("Configuration", GetType(String))
        table.Columns.Add("Suppressed", GetType(Boolean))
        ' TopLevelOnly chooses between only the top-level components and all components. When the
        ' call returns Nothing, the table stays empty but is still stored below.
        Dim comps As Object = swAssembly.GetComponents(TopLevelOnly)
        If comps IsNot Nothing Then
            For Each comp As Component2 In comps
                table.Rows.Add(comp.Name2, comp.GetPathName(), comp.ReferencedConfiguration, comp.IsSuppressed())
            Next
        End If
        ' The variable receives the table even when the assembly has no components, so later steps
        ' always find the four columns.
        context.Variable.Set(Components, table)
    End Sub

End Class
