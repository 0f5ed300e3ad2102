' Two workflow actions end Word work through an application object stored in a run-context
' variable: one quits the whole Word application, and the other closes only its active document.
' Each Run checks that the variable name is set and that the variable holds something, then
' converts the content to a Word application and reports a failed conversion with its own message.
' Both actions discard unsaved changes instead of prompting.
Imports System.ApplicationException
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Sharing
Imports Microsoft.Office
Imports Word = Microsoft.Office.Interop.Word


'''<summary>Fermeture de Word</summary>
<Action("{53674DEE-9296-4054-935D-D2050806C585}", Name:="CloseWord", Title:="CloseWord_Title",
        Description:="CloseWord_Description", Category:="WordApplication_Category", Position:=3, UseTimeout:=TRUE)>
Public Class CloseWord : Implements IAction

    ''' <summary>
    ''' Name of the variable that holds the Word application object; it defaults to "Word".
    ''' </summary>
    Private _WordApplication As String = "Word"
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("PropertyActions_WordApplication_DisplayName"), Description("Global_Str_VariableForWord")>
    <DefaultValue("Word"), PropertyOrder(1), Variable(TRUE), Required>
    Public Property WordApplication As String
        Get
            Return _WordApplication
        End Get
        Set(ByVal value As String)
            _WordApplication = value
        End Set
    End Property

    ''' <summary>
    ''' The Nothing check comes before the conversion, so an empty variable and a variable of the
    ''' wrong type produce different messages.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        If (WordApplication Is Nothing OrElse WordApplication.Length = 0) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForWord)
        If (context.Variable.Get(WordApplication) Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningWordInVariable, WordApplication))
        Dim wdApplication As Word.Application
        Try
            ' Assigning the Object to a Word.Application variable converts it at run time; a wrong
            ' type throws here and is reported as no Word in the variable.
            wdApplication = context.Variable.Get(WordApplication)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoWordInVariable, WordApplication))
        End Try

        With wdApplication
            ' Quit(False) closes Word without saving open documents; Run does not clear the
            ' variable, which keeps the reference.
            .Quit(False)
        End With
    End Sub

End Class

'''<summary>Fermeture du document Word en cours</summary>
<Action("{F4D3CDB8-1EF9-4E02-98BC-7B20493D7A1D}", Name:="CloseWordDoc", Title:="CloseWordDoc_Title", 
        Description:="CloseWordDoc_Description", Category:="WordDocument_Category", Position:=3, UseTimeout:=TRUE)>
Public Class CloseWordDoc : Implements IAction

    Private _WordApplication As String = "Word"
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("PropertyActions_WordApplication_DisplayName"), Description("Global_Str_VariableForWord")>
    <DefaultValue("Word"), PropertyOrder(1), Variable(TRUE), Required>
    Public Property WordApplication As String
        Get
            Return _WordApplication
        End Get
        Set(ByVal value As String)
            _WordApplication = value
        End Set
    End Property

    ''' <summary>
    ''' Same variable checks and conversion as CloseWord.Run.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        If (WordApplication Is Nothing OrElse WordApplication.Length = 0) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForWord)
        If (context.Variable.Get(WordApplication) Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningWordInVariable, WordApplication))
        Dim wdApplication As Word.Application
        Try
            wdApplication = context.Variable.Get(WordApplication)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoWordInVariable, WordApplication))
        End Try

        With wdApplication
            ' Exits without error when no active document is reported.
            If .ActiveDocument Is Nothing Then Exit Sub
            With .ActiveDocument
                ' Close(False) discards unsaved changes, and the Word application itself stays
                ' open for later actions.
                .Close(False)
            End With
        End With
    End Sub

End Class
