' Drives one connected-class panel, shown either as a link area or as a detail area for the item
' currently selected in a parent class. The link area is a sorted, filtered grid of connected rows
' with connection-kind tabs, per-tab counts and actions. The detail area is editor data plus a
' file or web preview. The constructor records the selected item's GUID and preview path, then
' builds the commands, actions and connection choices, and subscribes to hub events. Those events
' update the selection state and call ReloadData, which takes the link or detail path according to
' _detailArea. _isActive, set by SelectedClassItemChanged, decides whether RefreshLinkArea reloads
' or only drops the data.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports SOLROTIA.FrameWork.EventHub
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports ViewBox.Commands
Imports ViewBox.Controls
Imports ViewBox.EventHub.GlobalEventHubs
Imports ViewBox.Interface

Namespace ViewModels
    ''' <summary>
    ''' Model is the ConnectedClass being shown. _parentClass supplies the key and preview column
    ''' names, the column configuration and the editor reads. _detailArea is fixed in the
    ''' constructor and chooses which table every reload fills.
    ''' </summary>
    Public Class ConnectedClassViewModel
        Inherits ViewModel(Of ConnectedClass)
        Implements ISubscriber(Of GetSelectedRows)
        Implements ISubscriber(Of SelectedClassItemChanged)
        Implements ISubscriber(Of RefreshLinkArea)
        Implements ISubscriber(Of SelectedStructuredClassItemChanged)

        Private _name As String
        ''' <summary>
        ''' Replaced as a whole on each link-area reload. ApplyFilter and RefreshCount read it, and
        ''' it is set to Nothing whenever this instance is inactive or in detail mode.
        ''' </summary>
        Private _linkAreaData As DataTable
        ''' <summary>
        ''' Filled only when _detailArea is True. It is loaded asynchronously by
        ''' ReloadDetailAreaData and cleared on link-area reloads.
        ''' </summary>
        Private _detailAreaData As DataTable
        Private _actions As List(Of ActionViewModel)
        ''' <summary>
        ''' Every element is cast to DataRowView in StoreSelectionsAndFilter and in
        ''' Receive(GetSelectedRows), so other element types throw there.
        ''' </summary>
        Private _selectedConnectedItems As List(Of Object)
        Private _selectedConnectedItem As DataRowView
        ''' <summary>
        ''' Stays Nothing when the constructor is given no parent class and exits early.
        ''' </summary>
        Private _parentClass As [Class]

        Private _detailViewVisibility As Visibility = Visibility.Hidden
        Private _dataVisibility As Visibility = Visibility.Visible
        Private _connectionsVisibilty As Visibility = Visibility.Hidden
        Private _tabVisibility As Visibility = Visibility.Visible
        ''' <summary>
        ''' Set once in the constructor. ReloadData, ApplyFilter and the Receive handlers branch on
        ''' it.
        ''' </summary>
        Private _detailArea As Boolean
        ''' <summary>
        ''' A new GUID per instance. SelectedClassItemChanged compares it with
        ''' SelectedConnectedClass.Id to decide whether this instance is active, and it is stored
        ''' with the selection before a reload.
        ''' </summary>
        Private _Id As String = Guid.NewGuid().ToString()
        ''' <summary>
        ''' Holds at most one ConnectionViewModel per kind (Parent, Child, Equal), added only for
        ''' kinds the model allows.
        ''' </summary>
        Private _connections As List(Of ConnectionViewModel)
        Private _selectedConnection As ConnectionViewModel
        Private _selectedIndex As Integer
        Private _previewImage As BitmapImage
        Private _previewDocument As FlowDocument
        ''' <summary>
        ''' The setter maps Nothing or "" back to this value, so the browser binding always has an
        ''' address.
        ''' </summary>
        Private _previewWebBrowserContent As String = "about:blank"
        Private _previewEdrawingsFile As String
        Private _previewErrorMessage As String
        ''' <summary>
        ''' Kept as an Integer and exposed through SelectedPreviewIndex as a Preview value.
        ''' </summary>
        Private _selectedPreviewIndex As Integer
        Private _structuredClassViewModel As StructuredClassViewModel
        ''' <summary>
        ''' When True, SelectedClassItemChanged leaves the selected GUID and preview path unchanged.
        ''' They then come only from the structured node given to the constructor.
        ''' </summary>
        Private ReadOnly _structured As Boolean
        ''' <summary>
        ''' Key of the selected parent item, passed to GetData and GetEditorRead. An empty value
        ''' means no item is selected, and the detail area then shows an empty image preview.
        ''' </summary>
        Private _selectedClassSolrotiaGuid As String
        ''' <summary>
        ''' A local file path or a URI string. ReloadDetailAreaPreview decides by extension and by
        ''' File.Exists how to show it.
        ''' </summary>
        Private _selectedClassPreviewFile As String
        ''' <summary>
        ''' Set only when the constructor receives a structured node. Its Class, rather than
        ''' _parentClass, then provides the editor read.
        ''' </summary>
        Private _selectedStructuredItem As StructuredClassNodeViewModel
        ''' <summary>
        ''' True only after SelectedClassItemChanged named this instance's Id. RefreshLinkArea
        ''' reloads only active instances.
        ''' </summary>
        Private _isActive As Boolean = False
        ''' <summary>
        ''' A DataView RowFilter expression, where "" means no user filter. ApplyFilter and
        ''' RefreshCount combine it with the connection condition.
        ''' </summary>
        Private _UsedLinkAreaFilter As String = ""
        ''' <summary>
        ''' StoreSelectionsAndFilter reads it only when it is an ObservableCollection(Of Filter),
        ''' and then only the first entry.
        ''' </summary>
        Private _FilterItemsSource As Object = Nothing
        ''' <summary>
        ''' The same instance is cleared and refilled on each link-area reload, so readers always
        ''' see the latest stored state.
        ''' </summary>
        Private _SelectionBeforeReload As New Selection
        ''' <summary>
        ''' Stays Nothing unless the constructor finds a double-click action on the model or the
        ''' parent class.
        ''' </summary>
        Private _RowDoubleClickCommand As ICommand = Nothing
        ''' <summary>
        ''' The four column-order commands are created only for link-area instances and remain
        ''' Nothing in the detail area.
        ''' </summary>
        Private _SaveOrderCommand As ICommand
        Private _LoadOrderCommand As ICommand
        Private _DeleteOrderCommand As ICommand
        Private _DefaultOrderCommand As ICommand
        Private _GotFocusCommand As ICommand
        Private _ReloadDataCommand As ICommand = New RelayCommand(AddressOf ReloadDataArea, AddressOf CanReloadDataArea)
        Private _ClearFilterCommand As ICommand = New RelayCommand(AddressOf ClearFilter, AddressOf CanClearFilter)
        Private _FilterdListItemsCommand As ICommand = New RelayCommand(AddressOf FilterdListItems, AddressOf CanFilterdListItems)

#Region "Properties"

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                OnPropertyChanged("Name")
            End Set
        End Property

        Public Property LinkAreaData() As DataTable
            Get
                Return _linkAreaData
            End Get

            Set(value As DataTable)
                ' A reference comparison, so assigning the same table again raises no change
                ' notification.
                If _linkAreaData IsNot value Then
                    _linkAreaData = value
                    OnPropertyChanged("LinkAreaData")
                End If
            End Set
        End Property

        Public Property DetailAreaData() As DataTable
            Get
                Return _detailAreaData
            End Get

            Set(value As DataTable)
                If _detailAreaData IsNot value Then
                    _detailAreaData = value
                    OnPropertyChanged("DetailAreaData")
                End If
            End Set
        End Property

        Public Property Actions() As List(Of ActionViewModel)
            Get
                If _actions Is Nothing Then
                    _actions = New List(Of ActionViewModel)
                End If
                Return _actions
            End Get
            Set(value As List(Of ActionViewModel))
                _actions = value
                OnPropertyChanged("Actions")
            End Set
        End Property


        Public Property SelectedConnectedItems() As List(Of Object)
            Get
                If _selectedConnectedItems Is Nothing Then
                    _selectedConnectedItems = New List(Of Object)
                End If
                Return _selectedConnectedItems
            End Get

            Set(value As List(Of Object))
                ' Nothing is ignored, and so is the list already held. The getter call in the
                ' comparison creates an empty list first if none exists.
                If value IsNot Nothing AndAlso SelectedConnectedItems IsNot value Then
                    _selectedConnectedItems = value
                    OnPropertyChanged("SelectedConnectedItems")
                End If


            End Set
        End Property

        Public Property SelectedConnectedItem() As DataRowView
            Get
                Return _selectedConnectedItem
            End Get
            Set(value As DataRowView)
                Dim ret = _selectedConnectedItem IsNot value
                ' Nothing is ignored, so clearing the grid selection keeps the last selected row.
                ' ReloadData relies on that row to restore the selection.
                If ret And value IsNot Nothing Then
                    _selectedConnectedItem = value
                    OnPropertyChanged("SelectedConnectedItem")
                End If
            End Set
        End Property

        Public Property DetailViewVisibility As Visibility
            Get
                Return _detailViewVisibility
            End Get
            Set(value As Visibility)
                _detailViewVisibility = value

                ' Showing the detail view also hides the data grid. Any other value leaves
                ' DataVisibilty as it is.
                If _detailViewVisibility = Visibility.Visible Then _dataVisibility = Visibility.Hidden

                OnPropertyChanged("DetailViewVisibility")
                ' The name matches the property's own spelling "DataVisibilty". A corrected
                ' spelling here would stop the binding from updating.
                OnPropertyChanged("DataVisibilty")
            End Set
        End Property

        Public ReadOnly Property DataVisibilty As Visibility
            Get
                Return _dataVisibility
            End Get
        End Property


        Public Property ConnectionsVisibilty As Visibility
            Get
                Return _connectionsVisibilty
            End Get

            Set(value As Visibility)
                _connectionsVisibilty = value
                OnPropertyChanged("ConnectionsVisibilty")
            End Set
        End Property

        Public Property TabVisibility As Visibility
            Get
                Return _tabVisibility
            End Get

            Set(value As Visibility)
                _tabVisibility = value
                OnPropertyChanged("TabVisibility")
            End Set
        End Property

        Public ReadOnly Property IsDetailArea As Boolean
            Get
                Return _detailArea
            End Get
        End Property

        Public ReadOnly Property Id() As String
            Get
                Return _Id
            End Get
        End Property

        Public Property Connections() As List(Of ConnectionViewModel)
            Get
                If _connections Is Nothing Then
                    _connections = New List(Of ConnectionViewModel)
                End If
                Return _connections
            End Get
            Set(value As List(Of ConnectionViewModel))
                _connections = value
                OnPropertyChanged("Connections")
            End Set
        End Property

        Public Property SelectedConnection As ConnectionViewModel
            Get
                Return _selectedConnection
            End Get

            Set(value As ConnectionViewModel)
                ' The notification is always raised, but the filter is reapplied only when the
                ' connection actually changes.
                Dim ret = Not value.Equals(_selectedConnection)
                _selectedConnection = value
                OnPropertyChanged("SelectedConnection")
                If ret Then ApplyFilter()
            End Set
        End Property


        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get

            Set(value As Integer)

                ' Assigning the current index again raises no notification.
                If value <> _selectedIndex Then
                    _selectedIndex = value
                    OnPropertyChanged("SelectedIndex")

                End If

            End Set
        End Property

        Public Property PreviewImage As BitmapImage
            Get
                Return _previewImage
            End Get
            Set(value As BitmapImage)
                _previewImage = value
                OnPropertyChanged("PreviewImage")

            End Set
        End Property

        Public Property PreviewDocument As FlowDocument
            Get
                Return _previewDocument
            End Get
            Set(value As FlowDocument)
                _previewDocument = value
                OnPropertyChanged("PreviewDocument")

            End Set
        End Property

        Public Property PreviewWebBrowserContent As String
            Get
                Return _previewWebBrowserContent
            End Get
            Set(value As String)
                ' For example, both Nothing and "" store "about:blank".
                If String.IsNullOrEmpty(value) Then
                    _previewWebBrowserContent = "about:blank"
                Else
                    _previewWebBrowserContent = value
                End If

                OnPropertyChanged("PreviewWebBrowserContent")
            End Set
        End Property

        Public Property PreviewEdrawingsFile As String
            Get
                Return _previewEdrawingsFile
            End Get
            Set(value As String)
                _previewEdrawingsFile = value
                OnPropertyChanged("PreviewEdrawingsFile")

            End Set
        End Property

        Public Property PreviewErrorMessage As String
            Get
                Return _previewErrorMessage
            End Get
            Set(value As String)
                _previewErrorMessage = value
                OnPropertyChanged("PreviewErrorMessage")

            End Set
        End Property

        ''' <summary>
        ''' Casts between the enum and the stored Integer, so the bound index follows the member
        ''' order of Preview.
        ''' </summary>
        Public Property SelectedPreviewIndex As Preview
            Get
                Return CType(_selectedPreviewIndex, Preview)
            End Get
            Set(value As Preview)
                _selectedPreviewIndex = CInt(value)
                OnPropertyChanged("SelectedPreviewIndex")

            End Set
        End Property

        ''' <summary>
        ''' Raises no change notification. A new filter takes effect only on the next ApplyFilter or
        ''' reload.
        ''' </summary>
        Public Property UsedLinkAreaFilter As String
            Get
                Return _UsedLinkAreaFilter
            End Get
            Set(value As String)
                _UsedLinkAreaFilter = value
            End Set
        End Property

        ''' <summary>
        ''' Raises no change notification. The value is only read when a reload stores the current
        ''' filter.
        ''' </summary>
        Public Property FilterItemsSource As Object
            Get
                Return _FilterItemsSource
            End Get
            Set(value As Object)
                _FilterItemsSource = value
            End Set
        End Property

        Public ReadOnly Property SelectionBeforeReload As Selection
            Get
                Return _SelectionBeforeReload
            End Get

        End Property

        Public Property RowDoubleClickCommand As ICommand
            Get
                Return _RowDoubleClickCommand
            End Get
            Set(value As ICommand)
                _RowDoubleClickCommand = value
            End Set
        End Property

        ''' <summary>
        ''' Overloads hides any same-named member of the base class. The value is Nothing for
        ''' detail-area instances.
        ''' </summary>
        Public Overloads ReadOnly Property SaveOrderCommand As ICommand
            Get
                Return _SaveOrderCommand
            End Get
        End Property

        Public Overloads ReadOnly Property LoadOrderCommand As ICommand
            Get
                Return _LoadOrderCommand
            End Get
        End Property

        Public Overloads ReadOnly Property DeleteOrderCommand As ICommand
            Get
                Return _DeleteOrderCommand
            End Get
        End Property
        Public Overloads ReadOnly Property DefaultOrderCommand As ICommand
            Get
                Return _DefaultOrderCommand
            End Get
        End Property
        Public Property GotFocusCommand As ICommand
            Get
                Return _GotFocusCommand
            End Get
            Set(value As ICommand)
                _GotFocusCommand = value
            End Set
        End Property

        Public Property ReloadDataCommand As ICommand
            Get
                Return _ReloadDataCommand
            End Get
            Set(value As ICommand)
                _ReloadDataCommand = value
            End Set
        End Property
        Private Function CanReloadDataArea(parameter As Object) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Runs ReloadData through the UI dispatcher with storeSelection False, so the selection is not
        ''' restored.
        ''' </summary>
        Private Sub ReloadDataArea(parameter As Object)
            ' BeginInvoke queues the reload on the UI dispatcher, so it runs after the command
            ' handler returns rather than inside it.
            Application.Current.Dispatcher.BeginInvoke(New System.Action(Sub()
                                      ReloadData(False)
                                  End Sub))
        End Sub

        Public Property ClearFilterCommand As ICommand
            Get
                Return _ClearFilterCommand
            End Get
            Set(value As ICommand)
                _ClearFilterCommand = value
            End Set
        End Property

        Private Function CanClearFilter(parameter As Object) As Boolean
            Return True
        End Function
        Private Sub ClearFilter(parameter As Object)
            ' Publishes a ClearFilter message carrying this instance, so subscribers can tell
            ' which panel asked.
            EventHub.GlobalEventHubs.EventHub.Publish(New ClearFilter(Me))
        End Sub

        Public Property FilterdListItemsCommand As ICommand
            Get
                Return _FilterdListItemsCommand
            End Get
            Set(value As ICommand)
                _FilterdListItemsCommand = value
            End Set
        End Property

        Private Function CanFilterdListItems(parameter As Object) As Boolean
            Return True
        End Function

        Private Sub FilterdListItems(parameter As Object)

        End Sub

#End Region
#Region "Functions"


        ''' <summary>
        ''' In the detail area it only refreshes the editor data and preview. In the link area it
        ''' stores the selection and filter, fetches the connected rows and sorts them. It then
        ''' labels the columns from configuration, optionally reselects the previous row, applies
        ''' the filter and updates the per-connection counts. storeSelection controls only the
        ''' reselection.
        ''' </summary>
        Public Sub ReloadData(storeSelection As Boolean)

            ' The detail path clears the link table, so an instance never holds both tables.
            If _detailArea Then
                LinkAreaData = Nothing
                ' With no selected parent item there is nothing to read, so the preview is reset
                ' to an empty image instead of starting an async load.
                If Not String.IsNullOrEmpty(_selectedClassSolrotiaGuid) Then
                    ReloadDetailAreaData()
                Else
                    SelectedPreviewIndex = Preview.Image
                    PreviewImage = Nothing
                    DetailAreaData = Nothing
                End If
            Else
                DetailAreaData = Nothing
                ' Must run before LinkAreaData is replaced, because it reads the current selection
                ' and filter values.
                StoreSelectionsAndFilter()
                Dim sourceGuid As String = _selectedClassSolrotiaGuid

                Dim dt = Model.GetData(sourceGuid)
                ' GetSort returns "" when no column is sorted, which leaves the rows in source
                ' order.
                dt.DefaultView.Sort = GetSort()
                If Not String.IsNullOrEmpty(UsedLinkAreaFilter) Then
                    ' ApplyFilter below overwrites this with the combined user and connection
                    ' filter.
                    dt.DefaultView.RowFilter = UsedLinkAreaFilter
                End If
                ' Tags the table with the connected class's Guid under the key "GUID".
                dt.ExtendedProperties.Add("GUID", Model.Guid)

                ' Field definitions give TypeName for non-attribute columns. Attribute columns
                ' take Attributetype from their configuration instead.
                Dim lstfields = Model.Class.GetDataFieldsRead
                ' Counts only configured columns that exist in the table, so the stored Order
                ' values have no gaps. For example, with configured columns A, B and C where B is
                ' missing, A gets 0 and C gets 1.
                Dim cnt As Integer = 0
                ' The column configuration comes from the parent class's entry for this connected
                ' class, in ascending configured Order.
                For Each col In (From cc In _parentClass.ConnectedClasses Where cc.Guid = Model.Guid).FirstOrDefault().Columns.List.OrderBy(Function(c) c.Order)
                    Dim reqname = col.Name
                    ' Attribute columns are looked up by generated name, for example Attribute 7
                    ' becomes "SOLROTIAAttribute7". GetSort uses the same naming.
                    If col.Attribute > 0 Then reqname = String.Concat("SOLROTIAAttribute", col.Attribute.ToString())
                    Dim dc = dt.Columns(reqname)
                    If dc IsNot Nothing Then
                        ' Without an alias, the column keeps its existing caption.
                        If Not String.IsNullOrEmpty(col.AliasName) Then
                            dc.Caption = col.AliasName
                        End If
                        ' Stores visibility, order, icon and type name on the column as extended
                        ' properties.
                        dc.ExtendedProperties.Add("Visible", col.Visible)
                        dc.ExtendedProperties.Add("Order", cnt)
                        dc.ExtendedProperties.Add("Icon", col.Icon)
                        If col.Attribute > 0 Then
                            dc.ExtendedProperties.Add("TypeName", col.Attributetype)
                        Else
                            ' TypeName is Nothing when no field definition has this name.
                            dc.ExtendedProperties.Add("TypeName", (From f In lstfields Where f.Name = reqname Select f.TypeName).FirstOrDefault())
                        End If
                        cnt += 1
                    End If

                Next

                ' Captured before the table is replaced. The null-conditional yields Nothing when
                ' no row is selected.
                Dim selectedGuid = SelectedConnectedItem?.Item("SOLROTIAConnectedGUID").ToString()

                LinkAreaData = dt

                ' _detailArea is always False on this path, so only storeSelection decides whether
                ' to reselect.
                If storeSelection And Not _detailArea Then
                    Try
                        Dim vw As DataView = New DataView(LinkAreaData)
                        ' Finds the row with the remembered GUID. Its position in Rows equals its
                        ' index in the fresh, unsorted and unfiltered DataView. If no row matches,
                        ' IndexOf returns -1, the indexer throws, and the Catch keeps the current
                        ' selection.
                        Dim itm = (From datarow As DataRow In LinkAreaData.Rows Where datarow("SOLROTIAConnectedGUID").ToString() = selectedGuid).FirstOrDefault()
                        SelectedConnectedItem = vw(LinkAreaData.Rows.IndexOf(itm))
                    Catch ex As Exception

                    End Try

                End If

                ' Called after the new table is in place, because it writes the table's
                ' DefaultView.
                ApplyFilter()
                ' Counts are recomputed for every connection tab from the new table.
                RefreshCount()
            End If
        End Sub

        ''' <summary>
        ''' Async Sub, so ReloadData returns before the data arrives. The editor read runs on a
        ''' thread pool thread. The assignment and ReloadDetailAreaPreview run after the await, back
        ''' on the calling context.
        ''' </summary>
        Private Async Sub ReloadDetailAreaData()

            If _selectedStructuredItem Is Nothing Then
                DetailAreaData = Await Task.Run(Function() _parentClass.GetEditorRead(_selectedClassSolrotiaGuid, [Class].ColumnOriginEnum.Tile))
            Else
                DetailAreaData = Await Task.Run(Function() _selectedStructuredItem.Class.GetEditorRead(_selectedClassSolrotiaGuid, [Class].ColumnOriginEnum.Tile))
            End If
            ReloadDetailAreaPreview()
        End Sub

        ''' <summary>
        ''' Chooses the preview mode from the stored path. Image, web, rich text, plain log and CAD
        ''' files go to their own preview. A path that is not an existing file is tried as a URI.
        ''' Each failure sets Preview.Error with a formatted message.
        ''' </summary>
        Private Sub ReloadDetailAreaPreview()
            Dim PreviewFile = _selectedClassPreviewFile
            ' Cleared first so a file from the previous selection is not kept when the new preview
            ' is of another kind.
            PreviewEdrawingsFile = Nothing

            If Not String.IsNullOrEmpty(PreviewFile) Then
                ' Only an existing local file is dispatched by extension. Anything else is treated
                ' as a possible URI.
                If File.Exists(PreviewFile) Then
                    ' Lowercasing makes the match case-insensitive; for example "Part.PNG" yields
                    ' ".png".
                    Select Case Path.GetExtension(PreviewFile).ToLower()
                        Case ".bmp", ".jpg", ".jpeg", ".png", ".gif", ".tif", ".tiff"

                            Try
                                Dim objImage = New BitmapImage()
                                objImage.BeginInit()
                                objImage.UriSource = New Uri(PreviewFile)
                                ' OnLoad reads the whole image during EndInit, so the file is not
                                ' held open and read errors surface inside this Try.
                                objImage.CacheOption = BitmapCacheOption.OnLoad
                                objImage.EndInit()

                                PreviewImage = objImage
                                SelectedPreviewIndex = Preview.Image
                            Catch ex As Exception
                                SelectedPreviewIndex = Preview.Error
                                PreviewErrorMessage =
                                String.Format(My.Resources.Language.PreviewImageErrorMessage, ex.Message)
                            End Try


                        Case ".htm", ".html", ".txt", ".pdf", ".xml"
                            Try
                                ' The web browser preview is given the local path directly.
                                PreviewWebBrowserContent = PreviewFile
                                SelectedPreviewIndex = Preview.Web
                            Catch ex As Exception
                                SelectedPreviewIndex = Preview.Error
                                PreviewErrorMessage =
                                    String.Format(My.Resources.Language.PreviewPageErrorMessage, ex.Message)
                            End Try

                        Case ".rtf"
                            Try
                                Dim oFlowDocument As New FlowDocument
                                Dim oRtfTextRange = New TextRange(oFlowDocument.ContentStart, oFlowDocument.ContentEnd)

                                ' FileShare.Read lets other readers keep the file open while it
                                ' loads.
                                Using oFileStream = File.Open(PreviewFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                                    oRtfTextRange.Load(oFileStream, DataFormats.Rtf)
                                End Using

                                PreviewDocument = oFlowDocument
                                SelectedPreviewIndex = Preview.Rtf
                            Catch ex As Exception
                                SelectedPreviewIndex = Preview.Error
                                PreviewErrorMessage =
                            String.Format(My.Resources.Language.PreviewPageErrorMessage, ex.Message)
                            End Try

                        ' Log files are shown as plain text in one paragraph.
                        Case ".dpslog"
                            Try
                                Dim doc As New FlowDocument
                                Dim Content = File.ReadAllText(PreviewFile, Encoding.Default)
                                Dim p As New Paragraph(New Run(Content))
                                ' The page width is the measured text width plus 12, so the text
                                ' is not wrapped at the default page width.
                                doc.PageWidth = MeasureTextSize(Content, p.FontFamily, p.FontStyle, p.FontWeight,
                                                               p.FontStretch, p.FontSize).Width + 12

                                doc.Blocks.Add(p)

                                PreviewDocument = doc
                                SelectedPreviewIndex = Preview.Rtf
                            Catch ex As Exception
                                SelectedPreviewIndex = Preview.Error
                                PreviewErrorMessage =
                            String.Format(My.Resources.Language.PreviewPageErrorMessage, ex.Message)
                            End Try
                        ' These CAD and drawing extensions are handed to the eDrawings preview as
                        ' a path.
                        Case ".sldprt", ".sldasm", ".slddrw", ".prtdot", ".asmdot", ".drwdot", ".eprt", ".easm",
                        ".edrw", ".eprtx", ".easmx", ".edrwx", ".dxf", ".dwg", ".stl", ".par", ".psm", ".asm",
                        ".step", ".stp", ".3dxml", ".cal", ".ct1", ".prt", ".xpr", ".xas"
                            Try
                                PreviewEdrawingsFile = PreviewFile
                                SelectedPreviewIndex = Preview.eDrawings
                            Catch ex As Exception
                                SelectedPreviewIndex = Preview.Error
                                PreviewErrorMessage =
                            String.Format(My.Resources.Language.PreviewPageErrorMessage, ex.Message)
                            End Try

                        ' Unknown extensions show an error that names the extension.
                        Case Else
                            SelectedPreviewIndex = Preview.Error
                            PreviewErrorMessage = String.Format(My.Resources.Language.PreviewErrorMessage_FormatNotSupported,
                                                                System.IO.Path.GetExtension(PreviewFile))
                    End Select
                Else

                    ' Covers strings such as web addresses stored in the preview column.
                    If Uri.IsWellFormedUriString(PreviewFile, UriKind.RelativeOrAbsolute) Then
                        Try
                            ' A relative string is made absolute by UriBuilder, which supplies the
                            ' http scheme when none is given.
                            If Uri.IsWellFormedUriString(PreviewFile, UriKind.Relative) Then
                                PreviewWebBrowserContent = New System.UriBuilder(PreviewFile).Uri.AbsoluteUri
                            Else
                                PreviewWebBrowserContent = PreviewFile
                            End If

                            SelectedPreviewIndex = Preview.Web

                        Catch ex As Exception
                            SelectedPreviewIndex = Preview.Error
                            PreviewErrorMessage =
                                String.Format(My.Resources.Language.PreviewPageErrorMessage, ex.Message)
                        End Try
                    Else

                        ' Neither an existing file nor a well-formed URI, so the
                        ' file-does-not-exist message is shown.
                        SelectedPreviewIndex = Preview.Error
                        PreviewImage = Nothing
                        PreviewErrorMessage = My.Resources.Language.PreviewErrorMessage_FileDoesNotExist

                    End If


                End If

            Else
                ' An empty preview path shows an empty image rather than an error.
                SelectedPreviewIndex = Preview.Image
                PreviewImage = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Measures the text with FormattedText at the given typeface and size, using the
        ''' pixels-per-dip of a window so the width matches the current display scaling.
        ''' </summary>
        Private Function MeasureTextSize(text As String, fontFamily As FontFamily, fontStyle As FontStyle,
                                         fontWeight As FontWeight, fontStretch As FontStretch,
                                         fontSize As Double) As Size
            ' Pixels per dip come from the window that is active at this moment, or from the main
            ' window when none is active.
            Dim dpiWindow = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(x) x.IsActive)
            ' Falls back to the main window when no window is active.
            If dpiWindow Is Nothing Then dpiWindow = Application.Current.MainWindow
            Dim ft = New FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight,
                                       New Typeface(fontFamily, fontStyle, fontWeight, fontStretch), fontSize, Brushes.Black, VisualTreeHelper.GetDpi(dpiWindow).PixelsPerDip)

            Return New Size(ft.Width, ft.Height)

        End Function

        ''' <summary>
        ''' Captures the state to restore after a reload, keyed by SOLROTIAConnectedGUID and this
        ''' instance's Id. The multi-selection is recorded only when a single item is also selected,
        ''' and every item must be a DataRowView.
        ''' </summary>
        Public Sub StoreSelectionsAndFilter()
            ' Clearing first keeps items from an earlier reload from building up.
            SelectionBeforeReload.Clear()
            SelectionBeforeReload.Index = "SOLROTIAConnectedGUID"
            SelectionBeforeReload.Id = Id
            ' The single selection is stored as its SOLROTIAConnectedGUID text.
            If SelectedConnectedItem IsNot Nothing Then SelectionBeforeReload.SelectedItem = SelectedConnectedItem.Row("SOLROTIAConnectedGUID").ToString()
            If SelectedConnectedItem IsNot Nothing AndAlso SelectedConnectedItems.Count > 0 Then
                For Each itm In From o In SelectedConnectedItems Select (DirectCast(o, DataRowView)).Row("SOLROTIAConnectedGUID")
                    SelectionBeforeReload.SelectedItems.Add(itm.ToString())
                Next
            End If
            ' TryCast gives Nothing for any other type, and then no filter values are stored.
            Dim ifs = TryCast(FilterItemsSource, ObservableCollection(Of Filter))
            Dim mainfilter As Filter
            If ifs IsNot Nothing Then
                ' Only the first filter in the collection is captured.
                mainfilter = ifs(0)
                If mainfilter IsNot Nothing Then
                    For Each filterV In mainfilter.FilterValues
                        ' Only values with non-empty text are kept. They are cloned so later edits
                        ' to the live filter do not change the stored copy.
                        If filterV.Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(filterV.Value.ToString()) Then SelectionBeforeReload.FilteredItems.Add(DirectCast(filterV.Clone(), FilterValue))
                    Next
                End If

            End If

        End Sub


        ''' <summary>
        ''' Only visible columns with SortOrder above 0 are used, in SortOrder order. For example,
        ''' Name (1, ascending) and attribute 3 (2, descending) give "[Name] ASC, [SOLROTIAAttribute3]
        ''' DESC". With no such column the result is "", which clears the sort.
        ''' </summary>
        Private Function GetSort() As String
            Dim ret As String = ""
            ' Columns come from Model.Columns and are filtered to visible columns with SortOrder
            ' above 0.
            For Each c In From cn In Model.Columns.List Where cn.SortOrder > 0 AndAlso cn.Visible Order By cn.SortOrder
                Dim st As String = CStr(If(c.Attribute > 0, "[SOLROTIAAttribute" & c.Attribute.ToString() & "]",
                                            "[" & c.Name & "]") +
                                        IIf(c.SortType = Column.SortTypeEnum.Descending, " DESC", " ASC"))
                ' A separator is added only between terms, so the result has no leading comma.
                If ret.Length > 0 Then ret += ", "
                ret += st
            Next
            Return ret
        End Function

        ''' <summary>
        ''' The filter becomes UsedLinkAreaFilter, then " AND " if needed, then SOLROTIAConnection=
        ''' followed by the connection's integer value. If the expression is invalid, the empty
        ''' Catch keeps the previous RowFilter.
        ''' </summary>
        Public Sub ApplyFilter()
            ' The detail area has no link table, so nothing is filtered there.
            If Not _detailArea Then
                If LinkAreaData IsNot Nothing Then
                    Try
                        Dim ret = UsedLinkAreaFilter
                        ' For example, a user filter "[Name] LIKE 'A*'" with a selected connection
                        ' whose value is n gives "[Name] LIKE 'A*' AND SOLROTIAConnection=n". With
                        ' no connection selected, the user filter is used alone.
                        If _selectedConnection IsNot Nothing Then _
                            ret &=
                            If(Not String.IsNullOrEmpty(ret), " AND ", "") &
                            "SOLROTIAConnection=" & CInt(_selectedConnection.Connection).ToString()

                        ' Writing DefaultView.RowFilter updates every control bound to the default
                        ' view.
                        LinkAreaData.DefaultView.RowFilter = ret
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' For each connection tab it sets CountAbsolute to the rows of that connection without the
        ''' user filter, and Count to the rows with it. Both counts are 0 when there is no link
        ''' table.
        ''' </summary>
        Private Sub RefreshCount()
            For Each connection In Connections
                Dim cnt = 0
                Dim cnta = 0
                If LinkAreaData IsNot Nothing Then
                    ' A separate DataView leaves the sort and filter of DefaultView untouched.
                    Using vw = New DataView(LinkAreaData)
                        Dim filter = ""
                        ' The per-connection condition is used only while some connection is
                        ' selected. Otherwise both counts cover all rows.
                        If _selectedConnection IsNot Nothing Then _
                            filter = "SOLROTIAConnection=" & CInt(connection.Connection).ToString()
                        vw.RowFilter = filter
                        cnta = vw.Count
                        If Not String.IsNullOrEmpty(UsedLinkAreaFilter) Then
                            ' For example, with user filter X, Count uses "SOLROTIAConnection=n
                            ' AND X" while CountAbsolute used "SOLROTIAConnection=n".
                            If Not String.IsNullOrEmpty(filter) Then filter = filter & " AND "
                            filter = filter & UsedLinkAreaFilter
                        End If
                        vw.RowFilter = filter
                        cnt = vw.Count
                    End Using
                End If
                connection.CountAbsolute = cnta
                connection.Count = cnt
            Next
        End Sub

        ''' <summary>
        ''' Answers a selection request by publishing a SelectedRows message. It is tagged as coming
        ''' from the link area and carries the model Guid, this instance, the GUID of each selected
        ''' row, and the selected connection, with Equal when none is selected.
        ''' </summary>
        Public Overloads Sub Receive(subject As GetSelectedRows) Implements ISubscriber(Of GetSelectedRows).Receive
            Dim sRows = New SelectedRows With {.Area = ActionInformation.CallingEnum.LinkArea, .ClassGuid = Model.Guid, .ConnectedClassVM = Me}

            If SelectedConnectedItems IsNot Nothing Then
                For Each dr In SelectedConnectedItems
                    ' CType throws if a selected item is not a DataRowView.
                    Dim drv = CType(dr, DataRowView)
                    sRows.SolrotiaGuids.Add(drv.Row("SOLROTIAConnectedGUID").ToString())
                Next
            End If

            sRows.Connection = If(SelectedConnection Is Nothing, ConnectionEnum.Equal, SelectedConnection.Connection)

            EventHub.GlobalEventHubs.EventHub.Publish(sRows)
        End Sub

        Public Overloads Sub Receive(subject As SelectedClassItemChanged) Implements ISubscriber(Of SelectedClassItemChanged).Receive

            ' Structured instances keep the GUID and preview they were built with.
            If Not _structured Then
                If subject.SelectedClassItem Is Nothing Then
                    _selectedClassSolrotiaGuid = String.Empty
                    _selectedClassPreviewFile = String.Empty
                Else
                    Dim dr = subject.SelectedClassItem
                    ' The key column is the one named by the parent data source's Index.
                    _selectedClassSolrotiaGuid = dr.Row(_parentClass.Datasource.Index).ToString()
                    ' When the row has no preview column, the previous preview path is kept.
                    If dr.Row.Table.Columns.Contains(_parentClass.Datasource.Preview) Then _
                        _selectedClassPreviewFile =
                        dr.Row(_parentClass.Datasource.Preview).ToString()
                    dr = Nothing
                End If
            End If

            ' With no connected class selected, every instance drops its data and becomes
            ' inactive.
            If subject.SelectedConnectedClass Is Nothing Then
                LinkAreaData = Nothing
                DetailAreaData = Nothing
                _isActive = False
            ElseIf subject.SelectedConnectedClass.Id.Equals(Id) Then
                _isActive = True
                ' Reloads only when this area's table is empty, so reselecting a panel that
                ' already has data does not fetch again.
                If (_detailArea AndAlso DetailAreaData Is Nothing) OrElse (Not _detailArea AndAlso LinkAreaData Is Nothing) Then _
                    ReloadData(False)
            Else
                _isActive = False
            End If
        End Sub

        ''' <summary>
        ''' Inactive instances discard their tables. The next SelectedClassItemChanged that
        ''' activates them then finds them empty and reloads.
        ''' </summary>
        Public Overloads Sub Receive(subject As RefreshLinkArea) Implements ISubscriber(Of RefreshLinkArea).Receive
            If _isActive Then
                ReloadData(subject.StoreSelection)
            Else
                LinkAreaData = Nothing
                DetailAreaData = Nothing
            End If
        End Sub

        Public Overloads Sub Receive(subject As SelectedStructuredClassItemChanged) Implements ISubscriber(Of SelectedStructuredClassItemChanged).Receive


            ' Reloads only the detail area built for this structured class and node, and only
            ' while its data is still empty.
            If subject.SelectedStructuredClass Is _structuredClassViewModel AndAlso Not _selectedStructuredItem Is Nothing AndAlso subject.SelectedStructuredClassItem Is _selectedStructuredItem AndAlso _detailArea AndAlso DetailAreaData Is Nothing Then _
                ReloadData(False)
        End Sub

#End Region
#Region "New"


        ''' <summary>
        ''' scvm must not be Nothing, because IsStructuredClass is read from it. scnvm is Nothing
        ''' except for a structured node.
        ''' </summary>
        Public Sub New(model As ConnectedClass, parentClass As [Class], mwViewModel As MainWindowViewModel, detailArea As Boolean, scvm As StructuredClassViewModel, scnvm As StructuredClassNodeViewModel)
            MyBase.New(model)
            _structuredClassViewModel = scvm
            _structured = scvm.IsStructuredClass
            Name = model.Name

            ' Created before the early exit, so even an instance without a parent class has a
            ' focus command.
            GotFocusCommand = New GotFocusCommand(mwViewModel)

            ' With no parent class, the instance keeps no selection state, builds no actions or
            ' connections, and subscribes to no events.
            If parentClass Is Nothing Then Exit Sub


            If detailArea = False Then
                ' For example, this gives "ClassArea_<class area Guid>_LinkArea_<model Guid>",
                ' which separates the saved column order per class area and connected class.
                Dim key As String = "ClassArea_" & mwViewModel.ClassAreaClass.Guid & "_LinkArea_" & model.Guid
                _SaveOrderCommand = New SaveColumnOrderCommand(key)
                _LoadOrderCommand = New LoadColumnOrderCommand(key)
                _DeleteOrderCommand = New DeleteColumnOrderCommand(key)
                _DefaultOrderCommand = New StandardColumnOrderCommand(key)
            End If

            _parentClass = parentClass

            ' The selected GUID and preview come either from the main window's selected row or
            ' from the structured node.
            If scnvm Is Nothing Then
                If mwViewModel.SelectedClassItem IsNot Nothing Then
                    With mwViewModel.SelectedClassItem
                        _selectedClassSolrotiaGuid = .Row(_parentClass.Datasource.Index).ToString()
                        If .Row.Table.Columns.Contains(_parentClass.Datasource.Preview) Then _
                            _selectedClassPreviewFile =
                            .Row(_parentClass.Datasource.Preview).ToString()
                    End With
                End If
            Else
                _selectedStructuredItem = scnvm
                _selectedClassSolrotiaGuid = scnvm.DpsGuid
                ' The node's "SOLROTIAPreview" value is used as the preview path.
                _selectedClassPreviewFile = scnvm("SOLROTIAPreview").ToString()
            End If


            ' Set before SelectedConnection is assigned below, because its setter calls
            ' ApplyFilter, which checks _detailArea.
            _detailArea = detailArea

            ' AndAlso binds tighter than OrElse. Actions and connections are therefore built only
            ' for a link area that has a selected item: a structured node with a non-empty GUID,
            ' or no node while the main window has a selected row.
            If Not detailArea AndAlso
               (scnvm IsNot Nothing AndAlso Not String.IsNullOrEmpty(_selectedClassSolrotiaGuid) OrElse scnvm Is Nothing _
                AndAlso mwViewModel.SelectedClassItem IsNot Nothing) Then


                ' Each action is filtered by CanExecute for the current Windows user name. The
                ' parent class's link-area actions come first, then the connected class's own.
                For Each actionItem In model.Class.ActionsLinkArea.Where(Function(ai) ai.CanExecute(Environment.UserName))
                    Actions.Add(New ActionViewModel(actionItem, ActionInformation.CallingEnum.LinkArea))
                Next

                For Each actionItem In model.Actions.Where(Function(ai) ai.CanExecute(Environment.UserName))
                    Actions.Add(New ActionViewModel(actionItem, ActionInformation.CallingEnum.LinkArea))
                Next

                ' The connected class's double-click action takes precedence over the parent
                ' class's link-area action.
                If model.DoubleclickAction IsNot Nothing Then
                    RowDoubleClickCommand = New ActionCommand(model.DoubleclickAction, ActionInformation.CallingEnum.LinkArea)
                Else
                    If _parentClass.DoubleclickActionLinkArea IsNot Nothing Then _
                        RowDoubleClickCommand = New ActionCommand(_parentClass.DoubleclickActionLinkArea, ActionInformation.CallingEnum.LinkArea)
                End If

                'Linkconnection
                ConnectionsVisibilty = Visibility.Visible

                ' All three view models are created so any of them can be selected. Only the
                ' allowed ones are added to Connections, in the order Parent, Child, Equal.
                Dim parentConnection = New ConnectionViewModel(ConnectionEnum.Parent)
                Dim childconnection = New ConnectionViewModel(ConnectionEnum.Child)
                Dim equalConnection = New ConnectionViewModel(ConnectionEnum.Equal)


                If model.AllowParent Then Connections.Add(parentConnection)
                If model.AllowChild Then Connections.Add(childconnection)
                If model.AllowEqual Then Connections.Add(equalConnection)

                ' Falls back when the configured active kind is not allowed; for example, Child
                ' with AllowChild False and AllowEqual True selects Equal. LinkAreaData is still
                ' Nothing here, so the ApplyFilter call in the setter changes nothing until the
                ' first reload.
                Select Case model.ConnectionActive
                    Case ConnectionEnum.Child
                        If model.AllowChild Then
                            SelectedConnection = childconnection
                        ElseIf model.AllowEqual Then
                            SelectedConnection = equalConnection
                        Else
                            SelectedConnection = parentConnection
                        End If
                    Case ConnectionEnum.Parent
                        If model.AllowParent Then
                            SelectedConnection = parentConnection
                        ElseIf model.AllowChild Then
                            SelectedConnection = childconnection
                        Else
                            SelectedConnection = equalConnection
                        End If
                    Case ConnectionEnum.Equal
                        If model.AllowEqual Then
                            SelectedConnection = equalConnection
                        ElseIf model.AllowChild Then
                            SelectedConnection = childconnection
                        Else
                            SelectedConnection = parentConnection
                        End If
                End Select
                ' The tabs are hidden when the connected class differs from the parent class and
                ' only Equal can apply.
                If Not _parentClass.Guid.Equals(model.Guid) AndAlso Not model.AllowParent AndAlso Not model.AllowChild Then _
                    ConnectionsVisibilty = Visibility.Hidden
            End If


            ' Subscribes to three message types so later selection changes and refresh requests
            ' reach the Receive handlers.
            EventHub.GlobalEventHubs.EventHub.Subscribe(Of RefreshLinkArea)(Me)
            EventHub.GlobalEventHubs.EventHub.Subscribe(Of SelectedClassItemChanged)(Me)
            EventHub.GlobalEventHubs.EventHub.Subscribe(Of SelectedStructuredClassItemChanged)(Me)

        End Sub

#End Region


        ''' <summary>
        ''' Members take implicit values from 0 in declared order. Reordering them changes the
        ''' integer stored in _selectedPreviewIndex and the bound index.
        ''' </summary>
        Public Enum Preview
            [Error]
            Empty
            Image
            eDrawings
            Word
            Excel
            Web
            Rtf
        End Enum
    End Class
End Namespace
