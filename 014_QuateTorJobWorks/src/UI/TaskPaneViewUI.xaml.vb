' Backs a WPF task pane that keeps a list of SolidWorks model documents and runs a chosen job on
' each of them. The list is a plain List that is bound once as the SelectionList source on load.
' Because of that, every method that changes the list calls Items.Refresh afterward. Buttons fill
' the list from selected components, remove entries, or reset it to the active document, and a
' document change also resets it. The start button sets _changeOnListRun for the whole batch, so
' resets caused by opening and closing documents do not clear the list while it is being walked by
' index.
Imports System.Windows.Forms
Imports SOLROTIA.FrameWork.MVVM.Common
Imports QuateTor.Interop
Imports QuateTor.JobWorks.Jobs
Imports QuateTor.JobWorks.UI.Forms
Imports QuateTor.JobWorks.UI.Wizards
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Windows
Imports System.Windows.Controls
Namespace UI
Public Class JobworksTaskPaneViewWpf
    Private ReadOnly _swAddin As SwAddin
    Private ReadOnly _swApp As SldWorks
    Private ReadOnly _jobHandler As JobHandler
    Private ReadOnly _jobs As Jobs.Jobs
    Private ReadOnly _selection As List(Of ModelDoc2)
    Private _changeOnListRun As Boolean

    Private Sub JobworksTaskPaneViewWpf_OnLoaded(sender As Object, e As RoutedEventArgs)
        Dim bindingSelection As New Data.Binding With {.Source = _selection}
        SelectionList.SetBinding(ItemsControl.ItemsSourceProperty, bindingSelection)
    End Sub

    Private Function OnDocumentChanged() As Integer
        If _changeOnListRun Then
            Return 0
        End If
        ResetSelectionList()
        Return 0
    End Function


    Private Sub BtnMenu_OnClick(sender As Object, e As RoutedEventArgs)
        Dim settingsForm = New Settings(_swAddin, _jobs)
        settingsForm.Show()
    End Sub

    Private Sub BtnStart_OnClick(sender As Object, e As RoutedEventArgs)
        If (cmbJob.SelectedItem Is Nothing) Then Return

        Dim selectedJob As JobItem = cmbJob.SelectedItem
        If (_selection.Count <= 0) Then Return

        _changeOnListRun = True
        Try
            For i = 0 To _selection.Count - 1
                ' The active document goes to the job with no document argument. Any other entry
                ' is opened silently, or activated when the open reports it is already open, then
                ' run and closed.
                If _selection.Item(i) Is _swApp.ActiveDoc Then
                    _jobHandler.RunJob(selectedJob)
                Else
                    Dim errors As Integer
                    Dim warnings As Integer
                    Dim newDoc As ModelDoc2
                    newDoc = _swApp.OpenDoc6(_selection.Item(i).GetPathName, _selection.Item(i).GetType, swOpenDocOptions_e.swOpenDocOptions_Silent, "", errors, warnings)
                    If warnings = swFileLoadWarning_e.swFileLoadWarning_AlreadyOpen Then newDoc = _swApp.ActivateDoc2(_selection.Item(i).GetPathName, True, errors)
                    If newDoc Is Nothing Then Continue For
                    _jobHandler.RunJob(selectedJob, newDoc, True)
                    _swApp.CloseDoc(newDoc.GetPathName)
                End If
            Next
        Finally
            _changeOnListRun = False
        End Try
    End Sub

    Private Sub BtnGetSelection_OnClick(sender As Object, e As RoutedEventArgs)
        Dim mdl As ModelDoc2 = _swApp.ActiveDoc
        If (mdl Is Nothing) Then Return


        Dim selMgr As SelectionMgr = mdl.SelectionManager
        ' A mark of -1 counts selections whatever their mark, and the selection indices below run
        ' from 1 up to this count.
        Dim cnt = selMgr.GetSelectedObjectCount2(-1)

        _selection.Clear()

        ' loop through selected objects
        For i = 1 To cnt
            Select Case selMgr.GetSelectedObjectType3(i, -1)
                Case swSelectType_e.swSelCOMPONENTS
                    Dim selcomp = selMgr.GetSelectedObject6(i, -1)
                    If HasModelDoc(selcomp) Then
                        _selection.Add(selcomp.GetModelDoc2)
                    End If
            End Select
        Next

        ' If no selected component yields a model, the active document itself becomes the only
        ' entry.
        If _selection.Count = 0 Then
            _selection.Add(mdl)
        End If

        SelectionList.Items.Refresh()
    End Sub

    Private Sub BtnRemoveFromSelection_OnClick(sender As Object, e As RoutedEventArgs)

        If SelectionList.SelectedIndex = -1 Then Return
        Dim selectedItems As IList = SelectionList.SelectedItems

        For Each item In selectedItems
            _selection.Remove(item)
        Next

        ' Removing every entry falls back to the active document, as a reset does, so after
        ' removal the list is empty only when no document is active.
        If _selection.Count = 0 Then
            Dim mdl As ModelDoc2 = _swApp.ActiveDoc
            If mdl IsNot Nothing Then _selection.Add(mdl)
        End If
        SelectionList.Items.Refresh()

    End Sub

    Private Sub BtnClearSelection_OnClick(sender As Object, e As RoutedEventArgs)
        ResetSelectionList()
    End Sub

    Private Sub ResetSelectionList()
        _selection.Clear()
        Dim mdl As ModelDoc2 = _swApp.ActiveDoc
        If (mdl IsNot Nothing) Then _selection.Add(mdl)
        SelectionList.Items.Refresh()
    End Sub


    ''' <summary>
    ''' Returns True when the late-bound GetModelDoc2 call succeeds and returns a model. Exceptions,
    ''' for example from objects without that member, are swallowed and give False.
    ''' </summary>
    Private Function HasModelDoc(selectedObject As Object) As Boolean
        Dim modelDoc As ModelDoc2 = Nothing
        Try
            modelDoc = selectedObject.GetModelDoc2()
        Catch ex As Exception
        End Try
        If modelDoc IsNot Nothing Then
            Return True
        End If
    End Function

End Class
End Namespace
