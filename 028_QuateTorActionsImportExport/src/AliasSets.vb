' Loads an alias table from a spreadsheet file and stores it in the run's RunInfo under
' "AliasSetTable", where AliasSetsUtil.GetAliasSet later reads it. Run resolves the AliasSetFile
' property through variables and the context's path completion, checks that the file exists, and
' then copies the first table of the workbook's data set. A nested UITypeEditor gives the property
' grid a modal file dialog that starts from the current value and from the directory of the owning
' form's job file.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionAttribute

<ActionAttribute("{4571B6E8-FD39-4706-B998-050AD72BACFF}", Name:="AliasSets", Title:="AliasSets_Title", Description:="AliasSets_Description", Category:="ImportExport_Category", Position:=1, AllowSubAction:=False, UseTimeout:=False)>
Public Class AliasSets
    Implements IAction

    Public Sub New()
        AliasSetFile = ""
    End Sub


    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("AliasSets_AliasSetFile_DisplayName")>
    <Description("AliasSets_AliasSetFile_Description")>
    <PropertyOrder(1)>
    <Required()>
    <Editor(GetType(AliasSetsEditorDialog), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property AliasSetFile() As String


    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements QuateTor.Interfaces.IAction.Run

        ' The check runs on the raw property value, before any variable is resolved.
        If String.IsNullOrEmpty(AliasSetFile) Then Throw New ApplicationException(My.Resources.Language.AliasSets_Msg_FilepathMustBeSubmitted)

        ' Variables are resolved first and path completion is applied to that result, so both the
        ' existence check and the load use the final path.
        Dim Filepath = context.PathCompletion(context.Variable.Resolve(AliasSetFile))

        If Not IO.File.Exists(Filepath) Then Throw New ApplicationException(String.Format(My.Resources.Language.AliasSets_Msg_FileNotExists, Filepath))

        Try
            Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(Filepath)
            ' FormattedText makes the data set hold each cell's displayed text instead of its raw
            ' value.
            Dim workbookDataSet As System.Data.DataSet = workbook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText)
            ' The workbook is closed as soon as its data has been copied into the data set.
            workbook.Close()
            Dim dtAliasSet As System.Data.DataTable = workbookDataSet.Tables(0)
            context.RunInfo("AliasSetTable") = dtAliasSet
            workbookDataSet.Dispose()
        Catch ex As Exception
            ' Any failure here is rethrown with the file path in the message and the original
            ' exception kept as the inner exception, including a workbook that yields no table at
            ' Tables(0).
            Throw New ApplicationException(String.Format(My.Resources.Language.AliasSets_Msg_ErrorLoadingFile, Filepath), ex)
        End Try

    End Sub

#Region "Editor_Ctrls"

    ''' <summary>
    ''' Drop-down editor for AliasSetFile that opens AliasSetsEditor and writes back the path it
    ''' returns.
    ''' </summary>
    Private Class AliasSetsEditorDialog : Inherits System.Drawing.Design.UITypeEditor

        Public Overloads Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            If ((context Is Nothing) = False And context.Instance Is Nothing = False And provider Is Nothing = False) Then

                Dim startFile As String = String.Empty
                If Not String.IsNullOrEmpty(value.ToString()) Then
                    startFile = value.ToString()
                End If

                Dim jobFileDirectory As String = String.Empty
                Dim control As Object = Nothing
                Try
                    ' The context and the controls are used late-bound: OwnerGrid is taken from
                    ' the context, then parents are walked up to the first Form, whose Job.JobFile
                    ' gives the start directory. Any failure in these lookups is swallowed and the
                    ' directory stays empty.
                    control = CObj(context).OwnerGrid
                    Do Until control Is Nothing OrElse TypeOf (control) Is Form
                        control = control.parent
                    Loop
                    If control IsNot Nothing Then jobFileDirectory = IO.Path.GetDirectoryName(control.Job.JobFile)
                Catch
                End Try

                Using dialog As New AliasSetsEditor(startFile, jobFileDirectory)
                    ' Only OK replaces the value with the dialog's relative path; cancelling
                    ' returns the original value.
                    If dialog.ShowDialog(control) = DialogResult.OK Then
                        value = dialog.GetRelativePath
                    End If
                End Using
            End If
            Return CStr(value)
        End Function

        Public Overloads Overrides Function GetEditStyle(context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' The modal style is offered only when there is a context with an instance to edit.
            If ((context Is Nothing) = False And context.Instance Is Nothing = False) Then
                Return System.Drawing.Design.UITypeEditorEditStyle.Modal
            Else
                Return MyBase.GetEditStyle(context)
            End If
        End Function

    End Class

#End Region

End Class
