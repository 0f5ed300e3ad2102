' Three UI pieces share this file: a tree control that announces its refreshes, the code-behind of
' a WPF window that parses pipe-separated log text and filters it, and two property-grid drop-down
' editors. For the log window, ReadLog splits the text into entries and adds them to the view
' model's Log through AddLogEntry. It then hands the viewer's data object to the view model and
' calls DoFilter, which copies the matching entries into that object's Log. After that, setting
' any Hide flag or Filter reruns DoFilter at once. Each editor builds its ListBox on its first
' edit and reuses it for later edits on the same editor instance.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Markup
Imports System.Windows.Interop
Imports Microsoft.VisualBasic.CompilerServices
Imports QuateTor.LogViewer
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design


Public Class SolrotiaTree

    Inherits DevComponents.AdvTree.AdvTree
    ''' <summary>
    ''' Raised after a refresh, after RefreshItems and after a data source change, so listeners can
    ''' react once the tree has redrawn.
    ''' </summary>
    Public Event RefreshCalled()
    ''' <summary>
    ''' Setting this to False silences RefreshCalled only for Refresh; RefreshItems and data source
    ''' changes still raise it.
    ''' </summary>
    Public Property RefreshEnabled As Boolean = True
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        If RefreshEnabled = True Then
            RaiseEvent RefreshCalled()
        End If

    End Sub


    Public Overrides Sub RefreshItems()
        MyBase.RefreshItems()
        RaiseEvent RefreshCalled()
    End Sub
    Protected Overrides Sub OnDataSourceChanged(e As EventArgs)
        MyBase.OnDataSourceChanged(e)
        RaiseEvent RefreshCalled()
    End Sub

End Class


Partial Public Class LogView
    Inherits System.Windows.Window

    ''' <summary>
    ''' Keeps every parsed entry plus the filter state, and serves as the window's DataContext.
    ''' </summary>
    Private Class LogViewModel
        Private _hideTrace As Boolean = False
        Private _hideDebug As Boolean = False
        Private _hideInfo As Boolean = False
        Private _hideWarn As Boolean = False
        Private _hideError As Boolean = False
        ''' <summary>
        ''' Holds all parsed entries, unfiltered; ReadLog appends to it through AddLogEntry.
        ''' </summary>
        Private _Log As New ObservableCollection(Of LogItem)
        ''' <summary>
        ''' Each Hide setter stores its flag and reruns DoFilter straight away, so the visible list
        ''' follows the checkbox.
        ''' </summary>
        Public Property HideTrace() As Boolean
            Get
                Return _hideTrace
            End Get
            Set(ByVal value As Boolean)
                _hideTrace = value
                DoFilter()
            End Set
        End Property
        Public Property HideDebug() As Boolean
            Get
                Return _hideDebug
            End Get
            Set(ByVal value As Boolean)
                _hideDebug = value
                DoFilter()
            End Set
        End Property
        Public Property HideInfo() As Boolean
            Get
                Return _hideInfo
            End Get
            Set(ByVal value As Boolean)
                _hideInfo = value
                DoFilter()
            End Set
        End Property
        Public Property HideWarn() As Boolean
            Get
                Return _hideWarn
            End Get
            Set(ByVal value As Boolean)
                _hideWarn = value
                DoFilter()
            End Set
        End Property
        Public Property HideError() As Boolean
            Get
                Return _hideError
            End Get
            Set(ByVal value As Boolean)
                _hideError = value
                DoFilter()
            End Set
        End Property
        Public Property Log As ObservableCollection(Of LogItem)
            Get
                Return _Log
            End Get
            Set(value As ObservableCollection(Of LogItem))
                _Log = value
            End Set
        End Property

        Private _LogFiltered As New ObservableCollection(Of LogItem)
        Public Property LogFiltered As ObservableCollection(Of LogItem)
            Get
                Return _LogFiltered
            End Get
            Set(value As ObservableCollection(Of LogItem))
                _LogFiltered = value
            End Set
        End Property

        ''' <summary>
        ''' An empty filter disables text matching in DoFilter.
        ''' </summary>
        Private _filter As String = String.Empty
        Public Property Filter As String
            Get
                Return _filter
            End Get
            Set(ByVal value As String)
                _filter = value
                DoFilter()
            End Set
        End Property


        ''' <summary>
        ''' An entry is kept only if its level is one of the five known levels and that level is not
        ''' hidden, and the filter is empty or found, case-insensitively, in the message or the
        ''' exception. The match uses Like with surrounding *. For example, with Filter "timeout",
        ''' "Connection Timeout" lowers to "connection timeout", which is Like "*timeout*", so the
        ''' entry stays. Entries with any other level text never show.
        ''' </summary>
        Public Sub DoFilter()
            Dim lst = New ObservableCollection(Of LogItem)
            For Each row In _Log.Where(Function(r)
                                           Return ((Not HideTrace AndAlso r.Level = "Trace") OrElse (Not HideDebug AndAlso r.Level = "Debug") OrElse (Not HideInfo AndAlso r.Level = "Info") OrElse (Not HideWarn AndAlso r.Level = "Warn") OrElse (Not HideError AndAlso r.Level = "Error")) _
                                                  AndAlso
                                                  (String.IsNullOrEmpty(Filter) OrElse r.Message.ToLower Like $"*{Filter.ToLower}*" OrElse r.Exception.ToLower Like $"*{Filter.ToLower}*")

                                       End Function)
                lst.Add(row)
            Next
            ' A new collection is assigned on every call rather than clearing the old one. DataLog
            ' must already be set; ReadLog does that before its first call.
            DataLog.Log = lst

        End Sub

        Private _DataLog As LogViewerViewModel = Nothing
        Public Property DataLog As LogViewerViewModel
            Get
                Return _DataLog
            End Get
            Set(value As LogViewerViewModel)
                _DataLog = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' One view model lives as long as the window, so a second ReadLog call appends to the entries
    ''' already loaded.
    ''' </summary>
    Private _logVM As New LogViewModel

    ''' <summary>
    ''' Re-raised from the viewer's row double-click, with this window as the sender.
    ''' </summary>
    Public Event GotoRow(ByVal sender As Object, ByVal e As NlogViewerWpf.RowDoubleclickedEventArgs)
    Public Sub New()
        InitializeComponent()
        ' Gives WPF bindings in this window the thread's current culture, so dates and numbers are
        ' formatted to match it.
        Me.Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.IetfLanguageTag)
    End Sub

    ''' <summary>
    ''' Each entry is expected as timestamp|level|message|exception. A line whose first field parses
    ''' as a date starts a new entry; any other line joins the pending entry after a CRLF. For
    ''' example, with lines "T|Info|Start|", "  detail" and "T|Error|Fail|ex", where T parses as a
    ''' date, two entries result. The first one's exception field is CRLF followed by "  detail".
    ''' </summary>
    Public Sub ReadLog(log As String, jobPara As JobParameter)
        'check if the message begins with a time
        If Not String.IsNullOrEmpty(log) Then
            ' Only CRLF separates lines, and empty lines are dropped.
            Dim arr = log.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries).ToList
            Dim txt As String = ""
            For Each row In arr
                Dim d = row.Split("|"c)
                If IsDate(d(0)) Then
                    If Not String.IsNullOrEmpty(txt) Then

                        ' The finished entry is the pending text, not the current row; the current
                        ' row becomes the next pending text.
                        d = txt.Split("|"c)
                        ' Entries whose message starts with <JobParameter> are left out of the
                        ' log.
                        If Not d(2).StartsWith("<JobParameter>") Then
                            AddLogEntry(_logVM.Log, d(2), d(0), d(1), d(3))
                        End If
                    End If
                    txt = row
                Else
                    txt &= vbCrLf & row
                End If
            Next
            ' The last entry has no following date line to flush it, so it is added here.
            If Not String.IsNullOrEmpty(txt) Then
                Dim d = txt.Split("|"c)
                If Not d(2).StartsWith("<JobParameter>") Then
                    AddLogEntry(_logVM.Log, d(2), d(0), d(1), d(3))
                End If

            End If
        End If
        If jobPara IsNot Nothing Then
            ParameterTree1.DataSource = jobPara.Parameter
        End If

        ' The order matters: DoFilter writes into DataLog, and the DataContext is assigned only
        ' once the filtered list is in place.
        _logVM.DataLog = NLogViewer.Data
        _logVM.DoFilter()
        Me.DataContext = _logVM

    End Sub

    ''' <summary>
    ''' Builds one display row. It colours warnings yellow and errors tomato, gives all other levels
    ''' a transparent background, and lets text wrap without a height limit.
    ''' </summary>
    Private Sub AddLogEntry(lst As ObservableCollection(Of LogItem), Message As String, timestamp As String, level As String, exception As String)
        Dim e As New LogItem
        e.Message = Message
        e.Timestamp = timestamp
        e.Level = level
        e.Exception = exception
        e.TextWrapping = System.Windows.TextWrapping.Wrap
        e.TextMaxHeight = Double.MaxValue
        e.ListViewItemMaxHeight = Double.MaxValue
        Select Case level
            Case "Warn"
                e.Color = System.Windows.Media.Brushes.Yellow
            Case "Error"
                e.Color = System.Windows.Media.Brushes.Tomato
            Case Else
                e.Color = System.Windows.Media.Brushes.Transparent
        End Select
        ' A row that has a Row value gets a light grey background instead of its level colour.
        If e.Row.HasValue Then
            e.Color = New System.Windows.Media.BrushConverter().ConvertFromString("#f6f6f6")
        End If
        e.ToolTip = Message
        ' The number is 1-based and counts the entries already in the list, so the third entry
        ' added gets No 3.
        e.No = lst.Count + 1

        lst.Add(e)
    End Sub

    Private Sub NLogViewer_RowDoubleclick(sender As Object, e As NlogViewerWpf.RowDoubleclickedEventArgs)
        RaiseEvent GotoRow(Me, e)
    End Sub
End Class

Namespace Converter
''' <summary>
''' Drop-down editor that lists the property's own values, then the job's used variables, sorted and
''' wrapped as %name%.
''' </summary>
Friend Class EditListStringAndVariableTypeConverter
    Inherits UITypeEditor
    Private _edSvc As IWindowsFormsEditorService
    Private WithEvents LstConditions As ListBox

    ''' <summary>
    ''' Offers a drop-down only when the grid supplies an object being edited; otherwise the value
    ''' is not editable through this editor.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Dim v As UITypeEditorEditStyle
        If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
            v = UITypeEditorEditStyle.DropDown
        Else
            v = UITypeEditorEditStyle.None
        End If
        Return v
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim v As Object
        If context IsNot Nothing And context.Instance IsNot Nothing And provider IsNot Nothing Then
            ' The items are filled only once per editor instance, so later edits show the lists as
            ' they were at the first edit.
            If LstConditions Is Nothing Then
                LstConditions = New System.Windows.Forms.ListBox
                LstConditions.Height = 120
                LstConditions.MultiColumn = False
                LstConditions.SelectionMode = SelectionMode.One
                LstConditions.BackColor = Color.White
                ' If filling the list fails, for example because the object is not a CustomClass,
                ' the error is swallowed and the list keeps whatever was added so far.
                Try
                    Dim instance = CType(context.Instance, CustomPropertyGrid.CustomClass)
                    Dim List = instance(instance.IndexOf(context.PropertyDescriptor.Name)).List
                    For Each item In List
                        LstConditions.Items.Add(CustomPropertyGrid.GetString(item))
                    Next
                    ' List now holds the job's used variables, and Sort reorders that collection
                    ' itself.
                    List = instance.Job.UsedVariables
                    List.Sort()
                    For Each item In List
                        LstConditions.Items.Add("%" & CustomPropertyGrid.GetString(item) & "%")
                    Next
                Catch ex As Exception
                End Try
            End If
            If value Is Nothing Then value = ""
            ' Setting Text selects a matching item. When nothing matches, the selection is cleared
            ' so no earlier choice stays highlighted.
            LstConditions.Text = CStr(value)
            If LstConditions.Text <> value Then
                LstConditions.SelectedIndex = -1
            End If
            ' DropDownControl returns only when the drop-down closes, so the text read afterwards
            ' is the user's choice, or the original value if the user picked nothing.
            _edSvc = provider.GetService(GetType(IWindowsFormsEditorService))
            If _edSvc IsNot Nothing Then
                _edSvc.DropDownControl(LstConditions)
            End If
            v = LstConditions.Text
        Else
            v = ""
        End If
        Return v
    End Function

    ''' <summary>
    ''' Choosing an item closes the drop-down at once, so a single click commits the value.
    ''' </summary>
    Private Sub LstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstConditions.SelectedIndexChanged
        If _edSvc IsNot Nothing Then
            _edSvc.CloseDropDown()
        End If
    End Sub
End Class

''' <summary>
''' Same drop-down editor, but it lists only the property's own values, without any variables.
''' </summary>
Friend Class EditListStringTypeConverter
    Inherits UITypeEditor
    Private _edSvc As IWindowsFormsEditorService
    Private WithEvents LstConditions As ListBox

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Dim v As UITypeEditorEditStyle
        If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
            v = UITypeEditorEditStyle.DropDown
        Else
            v = UITypeEditorEditStyle.None
        End If
        Return v
    End Function

    ''' <summary>
    ''' Works like the variable-aware editor: the list is filled once, preselected from the current
    ''' value, and its text is returned when the drop-down closes.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim v As Object
        If context IsNot Nothing And context.Instance IsNot Nothing And provider IsNot Nothing Then
            If LstConditions Is Nothing Then
                LstConditions = New System.Windows.Forms.ListBox
                LstConditions.Height = 120
                LstConditions.MultiColumn = False
                LstConditions.SelectionMode = SelectionMode.One
                LstConditions.BackColor = Color.White
                Try
                    Dim instance = CType(context.Instance, CustomPropertyGrid.CustomClass)
                    Dim List = instance(instance.IndexOf(context.PropertyDescriptor.Name)).List
                    For Each item In List
                        LstConditions.Items.Add(CustomPropertyGrid.GetString(item))
                    Next
                Catch ex As Exception
                End Try
            End If
            If value Is Nothing Then value = ""
            LstConditions.Text = CStr(value)
            If LstConditions.Text <> value Then
                LstConditions.SelectedIndex = -1
            End If
            _edSvc = provider.GetService(GetType(IWindowsFormsEditorService))
            If _edSvc IsNot Nothing Then
                _edSvc.DropDownControl(LstConditions)
            End If
            v = LstConditions.Text
        Else
            v = ""
        End If
        Return v
    End Function

    ''' <summary>
    ''' Closes the drop-down as soon as a selection is made.
    ''' </summary>
    Private Sub LstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstConditions.SelectedIndexChanged
        If _edSvc IsNot Nothing Then
            _edSvc.CloseDropDown()
        End If
    End Sub
End Class
End Namespace
