' Stand-in for Telerik UI for WPF's tree list (RadTreeListView, GridViewDataColumn), so that its callers
' compile: the tree list keeps its columns, child path and selection; it draws nothing of its own.
Imports System.Windows
Imports System.Windows.Data

Namespace Telerik.Windows.Controls

    Partial Public Class GridViewColumn
        Inherits FrameworkContentElement
    End Class

    Public Class GridViewDataColumn
        Inherits GridViewColumn
        Public Property Header As Object
        Public Property DataMemberBinding As Binding
        Public Property Width As GridLength
    End Class

    Public Enum TreeListViewAutoExpandItemsMode
        AllLevels
        FirstLevel
    End Enum

    Public Class SelectionChangeEventArgs
        Inherits EventArgs
        Public Property AddedItems As IList(Of Object) = New List(Of Object)
        Public Property RemovedItems As IList(Of Object) = New List(Of Object)
    End Class

    Public Class RadTreeListView
        Inherits RadGridView
        Public Property IsFilteringAllowed As Boolean
        Public Property SelectionMode As System.Windows.Controls.SelectionMode
        Public Property AutoExpandItems As Boolean
        Public Property AutoExpandItemsMode As TreeListViewAutoExpandItemsMode
        Public Property AlternateRowBackground As Media.Brush
        Public Property CanUserSortColumns As Boolean
        Public Property ChildDataMemberPath As String
        Public Property ShowGroupPanel As Boolean
        Public Property ShowColumnHeaders As Boolean
        Public Property ShowColumnFooters As Boolean
        Public Property ShowColumnSortIndexes As Boolean
        Public ReadOnly Property SelectedItems As New Collections.ObjectModel.ObservableCollection(Of Object)
        ''' <summary>
        ''' This stub never raises SelectionChanged, not even when SelectedItems changes; Telerik's
        ''' tree list raises it whenever its selection changes.
        ''' </summary>
        Public Event SelectionChanged As EventHandler(Of SelectionChangeEventArgs)
    End Class

End Namespace
