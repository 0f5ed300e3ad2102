' Closes SolidWorks documents in the instance held by a context variable. The resolved singleFile
' value selects the mode: an empty value closes the active document, "*" closes every document,
' and any other text is passed to CloseDoc as a document name. IncludeUnsaved decides whether
' documents with unsaved changes may be closed.
Imports QuateTor.Interfaces
Imports SOLROTIA.FrameWork.SolidWorks
Imports System.ComponentModel
Imports SolidWorks.Interop.sldworks

<Action("{483F892D-632C-4A2D-96A3-59D1BDAB5AC0}", Name:="Close all doucuments", Title:="CloseAllDocuments_Title",
    Description:="CloseAllDocuments_Description", Category:="Global_Category_SolidWorksDocument", Position:=12, UseTimeout:=True)>
Public Class CloseAllDocuments
    Implements Interfaces.IAction

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName"),
     Description("Global_SolidWorks_Description"), DefaultValue("SOLIDWORKS"),
     PropertyOrder(1), Variable(), Required()>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("CloseAllDocuments_Unsaved_DisplayName"),
     Description("CloseAllDocuments_Unsaved_Description"),
     PropertyOrder(2)>
    Public Property IncludeUnsaved As Boolean = True

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("CloseAllDocuments_singleFile_DisplayName"),
     Description("CloseAllDocuments_singleFile_Description"),
     PropertyOrder(3), List(True, True, "*", "")>
    Public Property singleFile As String = "*"

    ''' <summary>
    ''' The variable name must be non-empty and the variable must hold an object castable to
    ''' SldWorks. Each failed check raises an ApplicationException naming the variable.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(Me.SolidWorks) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End If
        If context.Variable.Get([SolidWorks]) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
        End If
        Dim swApplication As SldWorks
        Dim swDocument As ModelDoc2
        Dim Doc As String
        Try
            swApplication = DirectCast(context.Variable.Get([SolidWorks]), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End Try
        ' singleFile may itself contain variable references, so it is resolved before the mode is
        ' chosen.
        Doc = context.Variable.Resolve([singleFile])
        Select Case Doc
            ' In a VB string comparison Nothing equals "", so a resolve that yields Nothing also
            ' lands in this case. With no active document, nothing happens.
            Case ""
                swDocument = swApplication.ActiveDoc
                If swDocument IsNot Nothing Then
                    ' GetSaveFlag is True when the document has unsaved changes. A changed
                    ' document is closed only when IncludeUnsaved is True.
                    If swDocument.GetSaveFlag() And IncludeUnsaved Then
                        swApplication.CloseDoc(swDocument.GetPathName)
                    Else
                        ' A document without unsaved changes is always closed. A changed one is
                        ' left open when IncludeUnsaved is False.
                        If Not swDocument.GetSaveFlag Then
                            swApplication.CloseDoc(swDocument.GetPathName)

                        End If
                    End If
                End If
            Case "*"
                swApplication.CloseAllDocuments(IncludeUnsaved)
            ' Any other text is passed unchanged to CloseDoc as the document name.
            Case Else
                swApplication.CloseDoc(Doc)
        End Select


    End Sub
End Class
