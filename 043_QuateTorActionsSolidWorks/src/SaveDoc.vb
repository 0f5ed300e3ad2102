' Saves the document active in a running SolidWorks session, either in place or under a new path.
' The option properties are views over one bit field, _SaveOptions, and each getter and setter
' tests or changes a single swSaveAsOptions_e flag. Run reads those properties back to build the
' options value. If FilePath resolves to a non-empty path, Run calls Extension.SaveAs with the
' current file version; otherwise it calls Save3. Any failure inside the save block, including the
' action's own checks, is rethrown as an ApplicationException whose message is the full text of
' the inner exception.
Imports System.ComponentModel

Imports QuateTor.Interfaces


Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

<ActionAttribute("{B1087C34-BFE0-47D5-93E7-EEBE18BC0619}" _
    , Title:=NameOf(My.Resources.Language.SaveDoc_Title) _
    , Category:=NameOf(My.Resources.Language.Global_Category_SolidWorksDocument) _
    , Description:=NameOf(My.Resources.Language.SaveDoc_Description) _
    , Position:=11 _
    , UseTimeout:=True _
    )>
Public Class SaveDoc
    Implements IAction

    ''' <summary>
    ''' Backing store for all option properties. Starting with only the Silent flag set makes Silent
    ''' read True and every other option read False, matching their DefaultValue attributes.
    ''' </summary>
    Private _SaveOptions As swSaveAsOptions_e = swSaveAsOptions_e.swSaveAsOptions_Silent

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.Global_SolidWorks_DisplayName)),
    Description(NameOf(My.Resources.Language.Global_SolidWorks_Description)),
    PropertyOrder(1),
    Variable(),
    [Required],
    DefaultValue("SOLIDWORKS")>
    Public Property [SolidWorks] As [String] = "SOLIDWORKS"

    ''' <summary>
    ''' An empty value or one that resolves to empty saves the document in place; otherwise it names
    ''' the target file for SaveAs.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.SaveDoc_FilePath_DisplayName)),
    Description(NameOf(My.Resources.Language.SaveDoc_FilePath_Description)),
    PropertyOrder(2),
    [Variable](False)>
    Public Property [FilePath] As [String] = ""

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_ExtendedOptions), 2), DisplayName(NameOf(My.Resources.Language.OpenDoc_IgnoreNotifications_DisplayName)),
    Description(NameOf(My.Resources.Language.OpenDoc_IgnoreNotifications_Description)),
    PropertyOrder(1),
    DefaultValue(True)>
    Public Property Silent As Boolean
        Get
            ' Tests one bit: with _SaveOptions holding only Silent, this returns True, while the
            ' Copy getter's And gives 0 and returns False.
            Return (_SaveOptions And swSaveAsOptions_e.swSaveAsOptions_Silent) > 0
        End Get
        Set(value As Boolean)
            If value Then
                ' Or sets just this flag and And Not clears just this flag, so toggling one option
                ' leaves the others unchanged.
                _SaveOptions = _SaveOptions Or swSaveAsOptions_e.swSaveAsOptions_Silent
            Else
                _SaveOptions = _SaveOptions And Not swSaveAsOptions_e.swSaveAsOptions_Silent
            End If
        End Set
    End Property

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_ExtendedOptions), 2), DisplayName(NameOf(My.Resources.Language.SaveDoc_SaveAsCopy_DisplayName)),
      Description(NameOf(My.Resources.Language.SaveDoc_SaveAsCopy_Description)),
      PropertyOrder(2),
      DefaultValue(False)>
    Public Property Copy As Boolean
        Get
            Return (_SaveOptions And swSaveAsOptions_e.swSaveAsOptions_Copy) > 0
        End Get
        Set(value As Boolean)
            If value Then
                _SaveOptions = _SaveOptions Or swSaveAsOptions_e.swSaveAsOptions_Copy
            Else
                _SaveOptions = _SaveOptions And Not swSaveAsOptions_e.swSaveAsOptions_Copy
            End If
        End Set
    End Property

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_ExtendedOptions), 2), DisplayName(NameOf(My.Resources.Language.SaveDoc_SaveReferences_DisplayName)),
      Description(NameOf(My.Resources.Language.SaveDoc_SaveReferences_Description)),
      PropertyOrder(3),
      DefaultValue(False)>
    Public Property SaveReferenced As Boolean
        Get
            Return (_SaveOptions And swSaveAsOptions_e.swSaveAsOptions_SaveReferenced) > 0
        End Get
        Set(value As Boolean)
            If value Then
                _SaveOptions = _SaveOptions Or swSaveAsOptions_e.swSaveAsOptions_SaveReferenced
            Else
                _SaveOptions = _SaveOptions And Not swSaveAsOptions_e.swSaveAsOptions_SaveReferenced
            End If
        End Set
    End Property

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_ExtendedOptions), 2), DisplayName(NameOf(My.Resources.Language.SaveDoc_AvoidRebuild_DisplayName)),
      Description(NameOf(My.Resources.Language.SaveDoc_AvoidRebuild_Description)),
      PropertyOrder(4),
      DefaultValue(False)>
    Public Property AvoidRebuildOnSave As Boolean
        Get
            Return (_SaveOptions And swSaveAsOptions_e.swSaveAsOptions_AvoidRebuildOnSave) > 0
        End Get
        Set(value As Boolean)
            If value Then
                _SaveOptions = _SaveOptions Or swSaveAsOptions_e.swSaveAsOptions_AvoidRebuildOnSave
            Else
                _SaveOptions = _SaveOptions And Not swSaveAsOptions_e.swSaveAsOptions_AvoidRebuildOnSave
            End If
        End Set
    End Property

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_ExtendedOptions), 2), DisplayName(NameOf(My.Resources.Language.SaveDoc_RefreshViews_DisplayName)),
   Description(NameOf(My.Resources.Language.SaveDoc_RefreshViews_Description)),
   PropertyOrder(5),
   DefaultValue(False)>
    Public Property UpdateInactiveViews As Boolean
        Get
            Return (_SaveOptions And swSaveAsOptions_e.swSaveAsOptions_UpdateInactiveViews) > 0
        End Get
        Set(value As Boolean)
            If value Then
                _SaveOptions = _SaveOptions Or swSaveAsOptions_e.swSaveAsOptions_UpdateInactiveViews
            Else
                _SaveOptions = _SaveOptions And Not swSaveAsOptions_e.swSaveAsOptions_UpdateInactiveViews
            End If
        End Set
    End Property

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_ExtendedOptions), 2), DisplayName(NameOf(My.Resources.Language.SaveDoc_PhasedDrawing_DisplayName)),
    Description(NameOf(My.Resources.Language.SaveDoc_PhasedDrawing_Description)),
    PropertyOrder(7),
    DefaultValue(False)>
    Public Property DetachedDrawing As Boolean
        Get
            Return (_SaveOptions And swSaveAsOptions_e.swSaveAsOptions_DetachedDrawing) > 0
        End Get
        Set(value As Boolean)
            If value Then
                _SaveOptions = _SaveOptions Or swSaveAsOptions_e.swSaveAsOptions_DetachedDrawing
            Else
                _SaveOptions = _SaveOptions And Not swSaveAsOptions_e.swSaveAsOptions_DetachedDrawing
            End If
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        ' The name exists but holds no value, so no SolidWorks instance was stored under it.
        If (context.Variable.Get(SolidWorks) Is Nothing) Then Throw New ApplicationException(String.Format(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks)))

        Dim swApp As SldWorks
        Try
            swApp = DirectCast(context.Variable.Get(SolidWorks), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        Dim resolvedSaveTo As String
        Dim swModel As ModelDoc2
        Dim Errors As Long
        Dim Warnings As Long


        ' Everything here runs inside one Try, so a missing document or a failed save is caught
        ' below and wrapped again.
        Try
            resolvedSaveTo = context.Variable.Resolve(FilePath)
            swModel = swApp.ActiveDoc

            'rudimentär
            If swModel Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

            ' Clears any selection in the model before saving.
            swModel.ClearSelection2(True)

            ' Nothing converts to 0 for an enum, so saveOpts starts with no flags. Each If adds
            ' its flag at most once, so for these distinct bit flags the sum equals their Or:
            ' Silent plus Copy gives the same value as Silent Or Copy.
            Dim saveOpts As swSaveAsOptions_e = Nothing
            If Silent Then saveOpts += swSaveAsOptions_e.swSaveAsOptions_Silent
            If SaveReferenced Then saveOpts += swSaveAsOptions_e.swSaveAsOptions_SaveReferenced
            If Copy Then saveOpts += swSaveAsOptions_e.swSaveAsOptions_Copy
            If AvoidRebuildOnSave Then saveOpts += swSaveAsOptions_e.swSaveAsOptions_AvoidRebuildOnSave
            If UpdateInactiveViews Then saveOpts += swSaveAsOptions_e.swSaveAsOptions_UpdateInactiveViews
            If DetachedDrawing Then saveOpts += swSaveAsOptions_e.swSaveAsOptions_DetachedDrawing
            ' The file is always saved in the current SolidWorks file format.
            Dim swSaveDocVersion As swSaveAsVersion_e = swSaveAsVersion_e.swSaveAsCurrentVersion 'optional, may be set as swSaveAsVersion_e. To save a lower version (default=.., 0)
            ' A non-empty resolved path chooses SaveAs to that path; an empty one chooses Save3 on
            ' the document's own file. Both calls fill Errors and Warnings and return whether the
            ' save worked.
            Dim success = If(resolvedSaveTo.Length > 0, swModel.Extension.SaveAs(resolvedSaveTo, CInt(swSaveDocVersion), CInt(saveOpts), Nothing, Errors, Warnings), swModel.Save3(CInt(saveOpts), Errors, Warnings))

            ' The message includes the target path and the error code from the failed call; for an
            ' in-place save the path part is empty.
            If success = False Then Throw New ApplicationException(String.Format(My.Resources.Language.SaveDoc_Msg_CouldntSaveFileTo, resolvedSaveTo, Errors))

        Catch ex As Exception
            ' ex.ToString includes the exception type and stack trace, so the caller gets the
            ' whole inner error as the message text.
            Throw New ApplicationException(ex.ToString)
        End Try
    End Sub
End Class
