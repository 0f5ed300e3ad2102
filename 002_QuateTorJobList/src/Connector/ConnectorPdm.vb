Imports System.Windows.Data

Namespace Connector.PDM

    ''' <summary>
    ''' The PDM connector's settings (WPF, hosted in the admin form): which vault variable fills which
    ''' column of JobList_Files, from which element (JobList.PropertiesToColumns, saved with the
    ''' admin form's Save). Shown for the vault named on the command line (/Vault).
    ''' </summary>
    ''' <summary>What the admin form uses of the PDM connector's panel.</summary>
    Public Interface IConnectorPdm
        ''' <summary>
        ''' The admin form sets this; setting it rebinds the grid.
        ''' </summary>
        Property Vault As String
        ''' <summary>
        ''' Raised when a property of any shown mapping changes; adding or removing mappings does
        ''' not raise it.
        ''' </summary>
        Event Changed(ByVal s As Object, ByVal e As EventArgs)
    End Interface

    Public Class ConnectorPdm
        Inherits System.Windows.Controls.UserControl
        Implements IConnectorPdm

        Public Event Changed(ByVal s As Object, ByVal e As EventArgs) Implements IConnectorPdm.Changed

        Private ReadOnly _title As New System.Windows.Controls.TextBlock With {.Margin = New System.Windows.Thickness(4), .FontWeight = System.Windows.FontWeights.Bold}
        ''' <summary>
        ''' Rows cannot be added or deleted here, only the mappings already in the list can be
        ''' edited.
        ''' </summary>
        Private ReadOnly _grid As New System.Windows.Controls.DataGrid With {.AutoGenerateColumns = False, .CanUserAddRows = False, .CanUserDeleteRows = False}
        Private _vault As String = ""
        ''' <summary>
        ''' The collection now shown and listened to, kept so its handler can be removed when Vault
        ''' is set again.
        ''' </summary>
        Private _bound As TrulyObservableCollection(Of PropertyToColumn)

        Public Sub New()
            ' origins and texts are parallel arrays: the text at index i names the origin at index
            ' i, so both must keep the same order and length.
            Dim origins = {PropertyToColumn.OriginEnum.ThisElement, PropertyToColumn.OriginEnum.MainElement, PropertyToColumn.OriginEnum.Model3D, PropertyToColumn.OriginEnum.ParentModel3D}
            Dim texts = {My.Resources.Language.EnumOrigin_ThisElement, My.Resources.Language.EnumOrigin_MainElement, My.Resources.Language.EnumOrigin_Model3D, My.Resources.Language.EnumOrigin_ParentModel3D}
            _grid.Columns.Add(New System.Windows.Controls.DataGridTextColumn With {.Header = My.Resources.Language.JobConfiguration_dgvParameters_colName, .Binding = New Binding("ColumnName"), .IsReadOnly = True})
            _grid.Columns.Add(New System.Windows.Controls.DataGridTextColumn With {.Header = My.Resources.Language.ConnectorPdmConfiguration_Title, .Binding = New Binding("Property")})
            ' Pairs each origin with its text by index, e.g. index 1 gives MainElement with
            ' EnumOrigin_MainElement. Key is written to the item's Origin and Value is shown.
            _grid.Columns.Add(New System.Windows.Controls.DataGridComboBoxColumn With {.ItemsSource = origins.Select(Function(o, i) New KeyValuePair(Of PropertyToColumn.OriginEnum, String)(o, texts(i))).ToList,
                              .SelectedValuePath = "Key", .DisplayMemberPath = "Value", .SelectedValueBinding = New Binding("Origin")})
            Dim panel As New System.Windows.Controls.DockPanel
            ' The title docks at the top; the grid, added last, fills the rest because a DockPanel
            ' stretches its last child.
            System.Windows.Controls.DockPanel.SetDock(_title, System.Windows.Controls.Dock.Top)
            panel.Children.Add(_title)
            panel.Children.Add(_grid)
            Content = panel
        End Sub

        ''' <summary>The vault whose variables are mapped; setting it shows the current mapping.</summary>
        Public Property Vault As String Implements IConnectorPdm.Vault
            Get
                Return _vault
            End Get
            Set(value As String)
                _vault = value
                _title.Text = My.Resources.Language.ConnectorPdmConfiguration_Title & ": " & value
                ' The handler comes off the old collection first, so setting Vault twice to the
                ' same collection still leaves one handler and raises Changed once per edit.
                If _bound IsNot Nothing Then RemoveHandler _bound.ItemPropertyChanged, AddressOf PropertyToColumnChanged
                ' The mapping always comes from JobList.PropertiesToColumns; the vault name
                ' changes only the title. When it is Nothing the grid shows no rows and no handler
                ' is added.
                _bound = JobList.PropertiesToColumns
                If _bound IsNot Nothing Then AddHandler _bound.ItemPropertyChanged, AddressOf PropertyToColumnChanged
                _grid.ItemsSource = _bound
            End Set
        End Property

        ''' <summary>
        ''' Every item property change turns into one Changed for the admin form, whichever mapping
        ''' or property it was.
        ''' </summary>
        Private Sub PropertyToColumnChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
