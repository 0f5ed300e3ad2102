Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Chooses the class the viewer starts with when the command line names none: the classes with their
''' descriptions; a double click or OK takes the selected one.
''' </summary>
Public Class ClassListWindow
    Inherits Window

    ''' <summary>
    ''' Single selection and read-only mean SelectedItem is at most one row, which Selection casts
    ''' to a class; the columns are added by hand in the constructor because auto-generation is off.
    ''' </summary>
    Private ReadOnly _grid As New DataGrid With {.AutoGenerateColumns = False, .IsReadOnly = True, .SelectionMode = DataGridSelectionMode.Single}

    Public Sub New()
        Title = My.Resources.Language.Global_Title
        Width = 480 : Height = 360
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        _grid.Columns.Add(New DataGridTextColumn With {.Header = "Name", .Binding = New Data.Binding("Name")})
        _grid.Columns.Add(New DataGridTextColumn With {.Header = "Beschreibung", .Binding = New Data.Binding("Description"), .Width = New DataGridLength(1, DataGridLengthUnitType.Star)})
        ' The rows are the items of ClassList.List, shown through their Name and Description
        ' properties as the two bindings above name them.
        _grid.ItemsSource = ClassList.List
        ' Setting DialogResult to True closes the dialog and makes ShowDialog return True; without
        ' a selected row a double click does nothing.
        AddHandler _grid.MouseDoubleClick, Sub() If _grid.SelectedItem IsNot Nothing Then DialogResult = True
        Dim ok As New Button With {.Content = "OK", .IsDefault = True, .Width = 80, .Margin = New Thickness(4)}
        ' OK with no selected row leaves the dialog open, so Selection only gets True with a row
        ' selected; IsDefault lets Enter trigger the same click.
        AddHandler ok.Click, Sub() If _grid.SelectedItem IsNot Nothing Then DialogResult = True
        ' IsCancel lets Escape or this button close the dialog with DialogResult False without a
        ' handler of its own.
        Dim cancel As New Button With {.Content = "Abbrechen", .IsCancel = True, .Width = 80, .Margin = New Thickness(4)}
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        buttons.Children.Add(ok) : buttons.Children.Add(cancel)
        Dim panel As New DockPanel
        ' A DockPanel fills its remaining space with its last child, so the buttons are docked at
        ' the bottom and the grid, added last, takes the rest.
        DockPanel.SetDock(buttons, Dock.Bottom)
        panel.Children.Add(buttons) : panel.Children.Add(_grid)
        Content = panel
    End Sub

    ''' <summary>The chosen class, Nothing when cancelled.</summary>
    Public Function Selection() As [Class]
        ' ShowDialog returns a nullable Boolean; only True counts, so cancelling or closing the
        ' window any other way gives Nothing.
        If ShowDialog() = True Then Return TryCast(_grid.SelectedItem, [Class])
        Return Nothing
    End Function

End Class
