' Backs an editing dialog that shows parameters as rows of a Telerik tree list view. Each
' NodeViewModel carries a parameter, its child rows and a prepared UI element that the data column
' shows when its cell loads. The window restores its placement from user settings and saves it on
' close. OK reports success only when an article is selected.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls

Namespace SWOODCenter.Editor

	Public Class NodeViewModel

		Public Sub New()
			Parameter = Nothing
			UiElement = Nothing
		End Sub

		Public ReadOnly Property ChildNodes As New ObservableCollection(Of NodeViewModel)

		Public Property Parameter As IParameter

		Public ReadOnly Property Name As String
			Get
				' Name yields an empty string instead of Nothing while no parameter is set.
				If Parameter IsNot Nothing Then
					Return Parameter.Name
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public Property UiElement As UIElement
	End Class

	Public Class SwoodCenterEditorWindow
		Inherits Window

		Public Sub New()
			InitializeComponent()


			Dim swPlacement As String = QuateTorUserSettings.SwoodCenterEditorWindow(GetType(SwoodCenterEditor))
			' An empty setting leaves the default placement, and a stored string that fails to
			' apply is ignored.
			If Not String.IsNullOrEmpty(swPlacement) Then
				Try
					SOLROTIA.FrameWork.Common.Window.SetPositionAndSize(Me, swPlacement)
				Catch
				End Try
			End If
		End Sub

		Private Sub SwoodCenterEditorWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
			' Un-minimizing first means the saved placement is a visible size.
			If Me.WindowState = Windows.WindowState.Minimized Then Me.WindowState = Windows.WindowState.Normal


			Try
				QuateTorUserSettings.SwoodCenterEditorWindow(GetType(SwoodCenterEditor)) = SOLROTIA.FrameWork.Common.Window.GetPositionAndSize(Me)
			Catch
			End Try
		End Sub

		Private Sub BtnOk_Click(sender As Object, e As RoutedEventArgs)
			' OK without a selected article counts as cancelled.
			If cboArticle.SelectedItem Is Nothing Then
				Me.DialogResult = False
			Else
				Me.DialogResult = True
			End If

			Me.Close()
		End Sub

		Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs)
			Me.DialogResult = False
			Me.Close()
		End Sub

		Private Sub TreeListView_CellLoaded(sender As Object, e As Telerik.Windows.Controls.GridView.CellEventArgs)
			Dim node = TryCast(e.Cell.DataContext, NodeViewModel)
			If node Is Nothing Then Return

			' Only the data and name columns are customized.
			Select Case TryCast(e.Cell.Column, FrameworkContentElement).Name
				Case "colData"
					TryCast(e.Cell, ContentControl).Content = node.UiElement

				Case "colName"
					If TypeOf node.Parameter Is EditorViewModel.Node Then
						TryCast(e.Cell, Control).FontWeight = FontWeights.Bold
					End If

			End Select
		End Sub

		Private Sub TreeListView_SelectionChanged(sender As Object, e As Telerik.Windows.Controls.SelectionChangeEventArgs)
			' Clearing on every change stops rows from staying selected.
			TreeListView.SelectedItems.Clear()
		End Sub
	End Class

	Friend Class SwoodCenterEditorWindowData
		Public Property Data As EditorViewModel
		Public Property Article As String
		Public Property Articles As List(Of String)
		Public Property Values As New List(Of DataValue)
		Public Property ParameterSort As New List(Of String)
		Public Property Context As QuateTor.Interfaces.IRunContext
	End Class

End Namespace
