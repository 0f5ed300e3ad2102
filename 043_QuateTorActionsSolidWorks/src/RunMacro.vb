' Runs a SolidWorks macro file in a running SolidWorks session. Run takes the SldWorks object from
' the variable named by SolidWorks. It resolves and completes the macro path, resolves the module
' and procedure names, and passes all three to RunMacro2. A False result from RunMacro2 becomes an
' exception.
Imports System.ComponentModel

Imports QuateTor.Interfaces


Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

<ActionAttribute("{3B5E6B5A-3587-4BEA-9B34-2CD3787C3045}", Name:="RunMacro" _
    , Title:=NameOf(My.Resources.Language.RunMacro_Title) _
    , Category:=NameOf(My.Resources.Language.Global_Category_SolidWorks) _
    , Description:=NameOf(My.Resources.Language.RunMacro_Description) _
    , Position:=22 _
    , UseTimeout:=True _
    )>
Public Class RunMacro
    Implements IAction

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.Global_SolidWorks_DisplayName)),
            Description(NameOf(My.Resources.Language.Global_SolidWorks_Description)),
            PropertyOrder(1),
            Variable(),
            [Required],
            DefaultValue("SOLIDWORKS")>
    Public Property [SolidWorks] As [String] = "SOLIDWORKS"

    ''' <summary>
    ''' The file dialog offers both .swp macros and .dll VSTA macros; both paths go to the same
    ''' RunMacro2 call.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.RunMacro_Macro_DisplayName)),
    Description(NameOf(My.Resources.Language.RunMacro_Macro_Description)),
    PropertyOrder(2),
    [File](FileAttribute.FileDialog.OpenFileDialog, "Makroauswahl", "SWP Datei (*.swp)|*.swp|VSTA Makro (*.dll)|*.dll"),
    [Required]()>
    Public Property [FilePath] As [String] = String.Empty

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.RunMacro_Module_DisplayName)),
     Description(NameOf(My.Resources.Language.RunMacro_Module_Description)),
     PropertyOrder(3)
     >
    Public Property [MacroModule] As [String] = String.Empty

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.RunMacro_Procedure_DisplayName)),
     Description(NameOf(My.Resources.Language.RunMacro_Procedure_Description)),
     PropertyOrder(4)
     >
    Public Property [MacroSub] As [String] = String.Empty


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements [IAction].Run

        If String.IsNullOrEmpty(Me.SolidWorks) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        Dim swApp As SldWorks
        Try
            swApp = CType(context.Variable.[Get](SolidWorks), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End Try

        Dim MacroPath As String = context.Variable.Resolve(FilePath)

        ' Both the entered and the resolved path must be non-empty. A FilePath that names a
        ' variable resolving to an empty string is rejected here, before any call into SolidWorks.
        If String.IsNullOrEmpty(FilePath) OrElse String.IsNullOrEmpty(MacroPath) Then
            Throw New ApplicationException(My.Resources.Language.RunMacro_Msg_MacroPathMustBeSubmitted)
        End If

        ' Only the completed path reaches RunMacro2, so relative entries are turned into the form
        ' the run context supplies.
        MacroPath = context.PathCompletion(MacroPath)

        ' The module and procedure names are resolved as variables too; empty results are passed
        ' to RunMacro2 unchanged.
        Dim MacroModuleString As String = context.Variable.Resolve(MacroModule)
        Dim MacroSubString As String = context.Variable.Resolve(MacroSub)


        Dim errors As Integer

        ' swRunMacroUnloadAfterRun unloads the macro once it finishes. RunMacro2 writes its error
        ' code into errors and returns whether the run succeeded.
        Dim retval = swApp.RunMacro2(MacroPath, MacroModuleString, MacroSubString, CInt(swRunMacroOption_e.swRunMacroUnloadAfterRun), errors)


        If (Not retval) Then
            Throw New ApplicationException(My.Resources.Language.RunMacro_Msg_MacroCouldntBeExecuted)
        End If

    End Sub
End Class
