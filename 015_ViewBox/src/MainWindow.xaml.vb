' Main application window: it wires the standard window commands to handlers, restores its layout
' from user settings on load and creates the view model with an IO service bound to itself.
' Drag-and-drop goes through the window's DropCommand in two steps. Preview drag-over asks
' CanExecute and caches the answer, and Drop then reads that cached flag. On close, row heights
' and window placement are written back and saved. Tab selection changes move keyboard focus to
' the first matching grid, found by a depth-first search of the visual tree.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Interop
Imports SOLROTIA.FrameWork.Common

Partial Public Class LoadMain
    Inherits ViewBox.WindowBase.WindowBase

#Region "Fields"

    ''' <summary>
    ''' Result of the last drag-over CanExecute check. It starts False, so a drop with no preceding
    ''' preview drag-over does nothing.
    ''' </summary>
    Private _dropAllowed As Boolean = False

#End Region

#Region "Constructors"

    Public Sub New()

        CommandBindings.Add(New CommandBinding(SystemCommands.CloseWindowCommand, AddressOf OnCloseWindow))
        ' Maximize and restore are enabled only when ResizeMode is CanResize or CanResizeWithGrip.
        ' Minimize is enabled whenever ResizeMode is not NoResize.
        CommandBindings.Add(New CommandBinding(SystemCommands.MaximizeWindowCommand, AddressOf OnMaximizeWindow, AddressOf OnCanResizeWindow))
        CommandBindings.Add(New CommandBinding(SystemCommands.MinimizeWindowCommand, AddressOf OnMinimizeWindow, AddressOf OnCanMinimizeWindow))
        CommandBindings.Add(New CommandBinding(SystemCommands.RestoreWindowCommand, AddressOf OnRestoreWindow, AddressOf OnCanResizeWindow))
        CommandBindings.Add(New CommandBinding(SystemCommands.ShowSystemMenuCommand, AddressOf OnShowSystemMenu))

        InitializeComponent()
        ' Without this, WPF bindings format numbers and dates as en-US, whatever the user's
        ' culture.
        Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.IetfLanguageTag)

        AddHandler Me.Loaded, AddressOf MainWindow_Opened
        AddHandler Me.PreviewDragOver, AddressOf MainWindow_OnPreviewDragOver
        AddHandler Me.Drop, AddressOf MainWindow_OnDrop
        AddHandler Me.Closed, AddressOf MainWindow_Closed

    End Sub

#End Region

#Region "Handles"

    ''' <summary>
    ''' Row heights use star units, so the stored values are proportions. For example, 3 and 1 give
    ''' the class area three quarters of the shared height. Errors while restoring placement are
    ''' swallowed, so a bad saved string leaves the default position and size.
    ''' </summary>
    Private Sub MainWindow_Opened(sender As Object, e As RoutedEventArgs)
        LogHelper.Log(LogHelper.LogLevel.Information, "ViewBox.Gui.WPF Open")

        ClassAreaRow.Height = New GridLength(ViewBoxUserSettings.ClassAreaHeight, GridUnitType.Star)
        ConnectedAreaRow.Height = New GridLength(ViewBoxUserSettings.ConnectedClassAreaHeight, GridUnitType.Star)
        If Not String.IsNullOrEmpty(ViewBoxUserSettings.MainWindow) Then
            Try
                DPS.FrameWork.Common.Window.SetPositionAndSize(Me, ViewBoxUserSettings.MainWindow)
            Catch
            End Try
        End If

        Try
            SetBindings()

        Catch ex As Exception
            Try
                LogHelper.Log(LogHelper.LogLevel.Error, "ViewBox.Gui.WPF (New) ERROR", ex)
            Catch
            End Try
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' With no command the drag shows "no drop". Otherwise the DragEventArgs are the CanExecute
    ''' parameter. When that returns True, the effects offered by the drag source are left
    ''' unchanged.
    ''' </summary>
    Private Sub MainWindow_OnPreviewDragOver(sender As Object, e As DragEventArgs)

        If Me.DropCommand Is Nothing Then
            e.Effects = DragDropEffects.None
            Return
        End If

        Me._dropAllowed = Me.DropCommand.CanExecute(e)

        If Me._dropAllowed = False Then
            e.Effects = DragDropEffects.None
        End If

    End Sub

    Private Sub MainWindow_OnDrop(sender As Object, e As DragEventArgs)
        If Me.DropCommand Is Nothing Then
            Return
        End If

        ' The cached drag-over result decides whether to execute, so CanExecute is not asked again
        ' at drop time.
        If Me._dropAllowed Then
            Me.DropCommand.Execute(e)
        End If
    End Sub

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs)
        ' CInt rounds to the nearest integer, with halves going to even. A star height of 1.6 is
        ' saved as 2 and 2.5 as 2, so saved proportions lose their fractional part.
        ViewBoxUserSettings.ClassAreaHeight = CInt(ClassAreaRow.Height.Value)
        ViewBoxUserSettings.ConnectedClassAreaHeight = CInt(ConnectedAreaRow.Height.Value)
        ViewBoxUserSettings.MainWindow = DPS.FrameWork.Common.Window.GetPositionAndSize(Me)
        ViewBoxUserSettings.Save()
        LogHelper.Log(LogHelper.LogLevel.Information, "ViewBox.Gui.WPF Close")
    End Sub

    Private Sub OnCanMinimizeWindow(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Not Me.ResizeMode = Windows.ResizeMode.NoResize
    End Sub

    Private Sub OnCanResizeWindow(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.ResizeMode = Windows.ResizeMode.CanResizeWithGrip OrElse Me.ResizeMode = Windows.ResizeMode.CanResize
    End Sub

    Private Sub OnCloseWindow(sender As Object, e As ExecutedRoutedEventArgs)
        SystemCommands.CloseWindow(Me)
    End Sub

    Private Sub OnMaximizeWindow(sender As Object, e As ExecutedRoutedEventArgs)
        SystemCommands.MaximizeWindow(Me)
    End Sub

    Private Sub OnMinimizeWindow(sender As Object, e As ExecutedRoutedEventArgs)
        SystemCommands.MinimizeWindow(Me)
    End Sub

    Private Sub OnRestoreWindow(sender As Object, e As ExecutedRoutedEventArgs)
        SystemCommands.RestoreWindow(Me)
    End Sub

    Private Sub OnShowSystemMenu(sender As Object, e As ExecutedRoutedEventArgs)
        ' For a maximized window the menu opens at (0, 5). Otherwise it opens 5 units inside the
        ' window's top-left corner.
        Dim pointForSystemMenu = If(Me.WindowState = Windows.WindowState.Maximized, New Point(0, 5), New Point(Me.Left + 5, Me.Top + 5))
        SystemCommands.ShowSystemMenu(Me, pointForSystemMenu)
    End Sub

#End Region 'Methoden

#Region "Methods"

    Private Sub SetBindings()
        ' The IO service gets this window, and the view model becomes the DataContext that all
        ' XAML bindings resolve against.
        Dim viewmodel = New ViewModels.MainWindowViewModel(New ViewBox.IOService.IoService(Me))
        Me.DataContext = viewmodel
    End Sub


    ''' <summary>
    ''' OverFlow Button aus und Toolbar klein machen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ToolBar_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim bar As ToolBar = TryCast(sender, ToolBar)

        ' The template parts are looked up by name, and a part that is not found is simply
        ' skipped.
        Dim overflowGrid As FrameworkElement = TryCast(bar.Template.FindName("OverflowGrid", bar), FrameworkElement)
        If overflowGrid IsNot Nothing Then
            overflowGrid.Visibility = Visibility.Collapsed
        End If

        Dim mainPanelBorder As FrameworkElement = TryCast(bar.Template.FindName("MainPanelBorder", bar), FrameworkElement)
        If mainPanelBorder IsNot Nothing Then
            mainPanelBorder.Margin = New Thickness()
        End If
    End Sub

    Private Sub TabControlClassArea_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles TabControlClassArea.SelectionChanged
        ' SelectionChanged also bubbles up from nested selectors. TryCast turns their items into
        ' Nothing, so only a tab's view model changes focus, and only the first added item counts.
        If e.AddedItems.Count > 0 Then
            Dim scvm As ViewBox.ViewModels.StructuredClassViewModel = TryCast(e.AddedItems(0), ViewBox.ViewModels.StructuredClassViewModel)
            If Not scvm Is Nothing Then
                If scvm.IsStructuredClass = True Then
                    Try
                        ' A structured class focuses a StructureGrid and any other class a
                        ' FilterGrid2, both searched under ClassArea. Focus errors are ignored.
                        Dim g As ViewBox.Controls.StructureGrid = LoadMain.FindVisualChild(Of ViewBox.Controls.StructureGrid)(Me.ClassArea)
                        If Not g Is Nothing Then
                            g.Focus()
                        End If
                    Catch
                    End Try
                Else
                    Try
                        Dim g As ViewBox.Controls.FilterGrid2 = LoadMain.FindVisualChild(Of ViewBox.Controls.FilterGrid2)(Me.ClassArea)
                        If Not g Is Nothing Then
                            g.Focus()
                        End If
                    Catch
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub TabControlLinkArea_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles TabControlLinkArea.SelectionChanged
        If e.AddedItems.Count > 0 Then
            Dim ccvm As ViewBox.ViewModels.ConnectedClassViewModel = TryCast(e.AddedItems(0), ViewBox.ViewModels.ConnectedClassViewModel)
            If Not ccvm Is Nothing Then
                ' Kombination View waehlen
                If ccvm.DetailViewVisibility = Visibility.Visible Then
                    Try
                        Dim g As ViewBox.Controls.ConnectedAreaGrid = LoadMain.FindVisualChild(Of ViewBox.Controls.ConnectedAreaGrid)(Me.TabControlLinkArea)
                        If Not g Is Nothing Then
                            g.Focus()
                        End If
                    Catch
                    End Try
                Else
                    ' Klassen View waehlen
                    If ccvm.DataVisibilty = Visibility.Visible Then
                        Try
                            Dim g As ViewBox.Controls.FilterGrid2 = LoadMain.FindVisualChild(Of ViewBox.Controls.FilterGrid2)(Me.TabControlLinkArea)
                            If Not g Is Nothing Then
                                g.Focus()
                            End If
                        Catch
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search in child order: each child's whole subtree is searched before its next
    ''' sibling. If child A contains grid X and sibling B is itself a grid, X is returned. Only
    ''' elements already present in the visual tree can be found, and Nothing is returned when there
    ''' is no match.
    ''' </summary>
    Private Shared Function FindVisualChild(Of T As DependencyObject)(parent As DependencyObject) As T
        Dim count As Integer = System.Windows.Media.VisualTreeHelper.GetChildrenCount(parent)
        For i As Integer = 0 To count - 1
            Dim child As DependencyObject = System.Windows.Media.VisualTreeHelper.GetChild(parent, i)
            If Not child Is Nothing AndAlso TypeOf child Is T Then
                Return CType(CObj(child), T)
            Else
                Dim result As T = FindVisualChild(Of T)(child)
                If Not result Is Nothing Then
                    Return result
                End If
            End If
        Next i
        Return Nothing
    End Function

#End Region

End Class
