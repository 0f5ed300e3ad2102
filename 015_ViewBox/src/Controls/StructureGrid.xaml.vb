' Builds a Telerik tree list view whose columns come from the visible columns of a view model's
' DataTable, and keeps its selection in step with a bindable SelectedItem. Setting ItemsSource
' rebuilds the columns. The key column gets a fixed template, and every other visible column gets
' the StructureCellTemplateSelector and carries its StructuredClassColumn in Tag. The selector
' reads that Tag to choose an icon or check box template for each cell. Selection flows from the
' grid to SelectedItem and back through the property callback, and the view model's last selected
' node is restored after a rebuild and after data loads.
Imports ViewBox.ViewModels
Imports System.Data
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.TreeListView

Namespace Controls
''' <summary>
''' Chooses a cell template by finding the node's own structured column with the Guid of the grid
''' column's Tag, then the class area column with the same field name.
''' </summary>
Public Class StructureCellTemplateSelector
    Inherits DataTemplateSelector

    ''' <summary>
    ''' Template returned for Boolean fields whose model column is not flagged Icon.
    ''' </summary>
    Property CheckBox As DataTemplate
    ''' <summary>
    ''' Template returned when the model column is flagged Icon; this is checked before the Boolean
    ''' test.
    ''' </summary>
    Property Icon As DataTemplate


    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        If TypeOf item Is StructuredClassNodeViewModel Then
            Dim strItem As StructuredClassNodeViewModel = item
            Dim cell = TryCast(container, Telerik.Windows.Controls.GridView.GridViewCell)
            ' If the container is not a GridViewCell, or its column has no StructuredClassColumn
            ' in Tag, this yields Nothing and the method falls through to return Nothing.
            Dim structuredClassColumn = TryCast(cell?.DataColumn?.Tag, StructuredClassColumn)

            If structuredClassColumn IsNot Nothing Then
                Dim structuredClassColumnC As StructuredClassColumn = Nothing
                Dim modelColumnC As Column = Nothing


                ' The column is looked up again in this node's Structured.Columns by Guid, so the
                ' cell is tagged with the node's instance rather than the one held by the grid
                ' column.
                structuredClassColumnC = (From cr In strItem.Structured.Columns Where cr.Guid.Equals(structuredClassColumn.Guid)).FirstOrDefault
                If structuredClassColumnC IsNot Nothing Then
                    ' The first class area column whose field name equals the structured column's
                    ' Field wins if names repeat.
                    modelColumnC = (From cr In strItem.Structured.Class.ColumnsClassArea.List Where cr.Field.Name.Equals(structuredClassColumnC.Field)).FirstOrDefault
                    If modelColumnC IsNot Nothing Then
                        ' Select Case True takes the first case that is true, so a Boolean field
                        ' flagged Icon gets the Icon template.
                        Select Case True
                            Case modelColumnC.Icon
                                ' Stores the pair, structured column first, in the cell's Tag;
                                ' only cells that receive a template are tagged.
                                cell.Tag = {structuredClassColumnC, modelColumnC}.ToList
                                Return Icon
                            Case modelColumnC.Field.Type Is GetType(Boolean)
                                cell.Tag = {structuredClassColumnC, modelColumnC}.ToList
                                Return CheckBox
                        End Select
                    End If
                End If
            End If
        End If
        ' Every other case returns Nothing, which leaves the column's default cell presentation.
        Return Nothing
    End Function


End Class

Public Class StructureGrid


    ''' <summary>
    ''' Two-way by default; each change of value rebuilds all grid columns through
    ''' ItemsSourcePropertyChanged.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(StructuredClassViewModel), GetType(StructureGrid), New FrameworkPropertyMetadata With {.PropertyChangedCallback = AddressOf ItemsSourcePropertyChanged, .BindsTwoWayByDefault = True})

    Public Property ItemsSource As StructuredClassViewModel
        Get
            Return GetValue(ItemsSourceProperty)
        End Get
        Set(value As StructuredClassViewModel)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    Private Shared ReadOnly SelItemSaveProperty As DependencyProperty = DependencyProperty.Register("SelItemSave", GetType(StructuredClassNodeViewModel), GetType(StructureGrid), New FrameworkPropertyMetadata With {.PropertyChangedCallback = Nothing, .BindsTwoWayByDefault = False})

    ''' <summary>
    ''' Does nothing if the inner tree list view does not exist yet, if the new value is Nothing or
    ''' if the structured class has no MainClass.
    ''' </summary>
    Private Shared Sub ItemsSourcePropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim sender As StructureGrid = d
        Dim _childElement As Telerik.Windows.Controls.RadTreeListView = sender.StructTreeListView

        If _childElement IsNot Nothing Then
            Dim cellTemplateSelector As StructureCellTemplateSelector = sender.TryFindResource("structureCellTemplateSelector")
            Dim vmData As StructuredClassViewModel = sender.ItemsSource

            If vmData IsNot Nothing Then
                If vmData.StructuredClass.MainClass Is Nothing Then
                Else

                    ' Dispatcher processing is suspended while the columns are cleared and
                    ' re-added, and it resumes when the Using block disposes the disabler.
                    Using disabler = _childElement.Dispatcher.DisableProcessing
                        _childElement.Columns.Clear()

                        ' The thread culture at rebuild time is fixed into each data column's
                        ' ConverterCulture, so values are formatted with it rather than the
                        ' element's language.
                        Dim OldCulture = System.Threading.Thread.CurrentThread.CurrentCulture
                        Dim langC = vmData.StructuredClass.MainClass.Class
                        Dim stylecell = TryCast(sender.TryFindResource("StyleCell"), Style)
                        Dim stylecellHeader = TryCast(sender.TryFindResource("StyleCellHeader"), Style)

                        ' Only DataTable columns whose Visible extended property equals True
                        ' become grid columns, in table order; a column without that property is
                        ' skipped.
                        For Each col In From c As DataColumn In (From c In vmData.StructureDataTable.Columns) Where c.ExtendedProperties("Visible") = True
                            ' The key column gets an empty header and a fixed template, cannot be
                            ' reordered, and gets neither Tag nor selector.
                            If col.ColumnName.Equals("SOLROTIAStructuredKey") Then


                                Dim icoColGrid As New GridViewDataColumn With {.Header = String.Empty, .DataMemberBinding = New Binding("SOLROTIAStructuredKey"),
                                            .CellTemplate = sender.TryFindResource("FirstColumnCellTemplate"),
                                            .IsFilterable = True,
                                            .IsReadOnly = True,
                                            .IsReorderable = False,
                                            .CellStyle = stylecell,
                                            .HeaderCellStyle = stylecellHeader
                                            }

                                _childElement.Columns.Add(icoColGrid)

                            Else
                                ' Other columns bind by column name with the captured culture,
                                ' share the selector and carry their StructuredClassColumn in Tag,
                                ' which SelectTemplate reads.
                                Dim colGrid As New GridViewDataColumn With {.Header = col.Caption, .DataMemberBinding = New Binding(col.ColumnName) With {.ConverterCulture = OldCulture},
                                            .CellTemplateSelector = cellTemplateSelector,
                                            .IsFilterable = True,
                                            .IsReadOnly = True,
                                            .CellStyle = stylecell,
                                            .HeaderCellStyle = stylecellHeader,
                                        .Tag = col.ExtendedProperties("StructuredClassColumn")
                             }
                                _childElement.Columns.Add(colGrid)

                            End If

                        Next


                    End Using

                    ' After the rebuild, the view model's last selected node is put back into the
                    ' grid unless GetData is true.
                    Dim currSelItem As StructuredClassNodeViewModel = vmData.LastSelectedStructuredItem
                    If Not vmData.GetData Then _childElement.SelectedItem = currSelItem

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the grid's selection; two-way by default, so a bound view model receives the row
    ''' chosen in the grid.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(StructureGrid), New FrameworkPropertyMetadata With {.PropertyChangedCallback = AddressOf SelectedItemPropertyPropertyChanged, .BindsTwoWayByDefault = True})

    Public Property SelectedItem As Object
        Get
            Return GetValue(SelectedItemProperty)
        End Get
        Set(value As Object)
            SetValue(SelectedItemProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Writes to the grid only when the new value differs, so a value that came from
    ''' SelectionChanged does not trigger a second assignment to the grid.
    ''' </summary>
    Private Shared Sub SelectedItemPropertyPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim sender As StructureGrid = d
        Dim grid = sender.StructTreeListView
        ' Nothing clears the grid's selection, but only if something is selected.
        If e.NewValue Is Nothing Then
            If grid.SelectedItem IsNot Nothing Then
                grid.SelectedItem = Nothing
            End If
        ElseIf Not e.NewValue.Equals(grid.SelectedItem) Then
            grid.SelectedItem = e.NewValue
        End If

    End Sub
    Public Shared ReadOnly GotFocusCommandProperty As DependencyProperty = DependencyProperty.Register("GotFocusCommand", GetType(System.Windows.Input.ICommand), GetType(StructureGrid), New FrameworkPropertyMetadata With {.PropertyChangedCallback = AddressOf GotFocusCommandPropertyChanged, .BindsTwoWayByDefault = True})

    Private Shared Sub GotFocusCommandPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

    End Sub
    Public Property GotFocusCommand As System.Windows.Input.ICommand
        Get
            Return GetValue(GotFocusCommandProperty)
        End Get
        Set(value As System.Windows.Input.ICommand)
            SetValue(GotFocusCommandProperty, value)
        End Set
    End Property
    Public Sub New()

        ' quest'echiamata è richiesta da Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        StructTreeListView.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Focus on the control is passed to the inner tree list view, then GotFocusCommand runs with a
    ''' Nothing parameter if it is set and can execute.
    ''' </summary>
    Private Sub StructureGrid_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        StructTreeListView.Focus()
        If GotFocusCommand IsNot Nothing Then
            If GotFocusCommand.CanExecute(Nothing) Then
                GotFocusCommand.Execute(Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the first newly added item, or Nothing when the change only removed items; setting
    ''' SelectedItem runs SelectedItemPropertyPropertyChanged, where the equality check stops a
    ''' reassignment.
    ''' </summary>
    Private Sub StructTreeListView_SelectionChanged(sender As Object, e As Telerik.Windows.Controls.SelectionChangeEventArgs)
        SelectedItem = e.AddedItems.FirstOrDefault

    End Sub

    ''' <summary>
    ''' When loading finishes, reselects and focuses the view model's last selected node if the grid
    ''' has not already selected that same object; the check compares references with Is.
    ''' </summary>
    Private Sub StructTreeListView_DataLoaded(sender As Object, e As EventArgs) Handles StructTreeListView.DataLoaded
        Dim grid As Telerik.Windows.Controls.RadTreeListView = sender
        Dim vmData As StructuredClassViewModel = ItemsSource

        If grid.ItemsSource IsNot Nothing Then
            If vmData IsNot Nothing Then
                Dim selit = vmData.LastSelectedStructuredItem
                If selit Is Nothing Then Return

                If Not grid.SelectedItem Is selit Then
                    grid.SelectedItem = selit
                    grid.Focus()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the double-clicked node's command with a Nothing parameter and without calling
    ''' CanExecute; it ignores sources that are not a TreeListViewRow, rows not bound to a
    ''' StructuredClassNodeViewModel and nodes with no command.
    ''' </summary>
    Private Sub StructTreeListView_RowMouseDoubleClick(sender As Object, e As RoutedEventArgs)
        Dim ele = TryCast(e.Source, Telerik.Windows.Controls.TreeListView.TreeListViewRow)
        If ele IsNot Nothing Then
            Dim strItem As StructuredClassNodeViewModel = TryCast(ele.DataContext, StructuredClassNodeViewModel)
            If strItem IsNot Nothing Then
                If strItem.RowDoubleClickCommand IsNot Nothing Then
                    strItem.RowDoubleClickCommand.Execute(Nothing)
                End If
            End If
        End If
    End Sub
End Class
End Namespace
