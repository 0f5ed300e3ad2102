Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports System.Windows.Forms

Namespace QuateTor.LogViewer
    ''' <summary>
    ''' View model for the log list. Entries are staged in LogAdd, and MoveLines moves them into the
    ''' observable Log collection, dropping the oldest rows beyond MaxLines. Two lazily created
    ''' commands copy rows to the clipboard or clear the list, and both are enabled only while Log
    ''' has entries.
    ''' </summary>
    Public Class LogViewerViewModel
        Implements INotifyPropertyChanged

        Public Sub New()
            MyBase.New
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Typed as Object, but only this initializer and the typed Log setter assign it, which the
        ''' Log getter's conversion relies on.
        ''' </summary>
        Private _log As Object = New System.Collections.ObjectModel.ObservableCollection(Of LogItem)

        ''' <summary>
        ''' Sammelt die Einträge des Logs
        ''' </summary>
        Property Log As ObservableCollection(Of LogItem)
            Get
                Return _log
            End Get
            Set(value As ObservableCollection(Of LogItem))
                _log = value
                ' CallerMemberName supplies "Log", so bindings pick up a replaced collection.
                OnPropertyChanged
            End Set
        End Property

        Property SelectedItems As New List(Of LogItem)

        Property MaxLines As Long = 500
        Property Padding As String = String.Empty

        Property LogAdd As New List(Of LogItem)
        ''' <summary>
        ''' The loop count is fixed on entry and items are taken from the head of LogAdd, so they
        ''' move in order. With MaxLines 500, a full Log and 3 staged items, Log stays at 500 rows
        ''' after dropping its 3 oldest. A MaxLines of 0 or less turns trimming off.
        ''' </summary>
        Sub MoveLines()
            For i As Integer = 0 To LogAdd.Count - 1
                Log.Add(LogAdd(0))
                LogAdd.RemoveAt(0)
                If MaxLines > 0 Then
                    While Log.Count > MaxLines
                        Log.RemoveAt(0)
                    End While
                End If
            Next
        End Sub

        Private Sub OnPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = "")

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

        End Sub

#Region "CopyToClipboardCommand"
        Private _copyToClipboardCommand As ICommand
        Public ReadOnly Property CopyToClipboardCommand() As ICommand
            Get
                If _copyToClipboardCommand Is Nothing Then
                    _copyToClipboardCommand = New RelayCommand(AddressOf CopyToClipboard, AddressOf CanCopyToClipboard)
                End If

                Return _copyToClipboardCommand
            End Get
        End Property

        ''' <summary>
        ''' Kopieren des Logs in die Zwischenablage
        ''' </summary>
        Private Sub CopyToClipboard(obj As Object)
            Dim txt As String = ""
            If Log.Count = 0 Then Exit Sub
            ' Two or more selected rows copy only those rows, in SelectedItems order; zero or one
            ' selected row copies the whole log.
            If SelectedItems.Count > 1 Then
                For Each item In SelectedItems
                    ' Each row becomes timestamp, Padding and message, then any exception text on
                    ' its own line, then a line break.
                    txt += item.Timestamp
                    txt += Padding
                    txt += item.Message
                    If Not String.IsNullOrEmpty(item.Exception) Then
                        txt += vbNewLine
                        txt += item.Exception
                    End If
                    txt += vbNewLine
                Next
            Else
                For Each item In Log
                    txt += item.Timestamp
                    txt += Padding
                    txt += item.Message
                    If Not String.IsNullOrEmpty(item.Exception) Then
                        txt += vbNewLine
                        txt += item.Exception
                    End If
                    txt += vbNewLine
                Next
            End If
            ' The Windows Forms Clipboard needs an STA thread.
            Clipboard.SetText(txt)
        End Sub

        ''' <summary>
        ''' Kann kopiert werden
        ''' </summary>
        Private Function CanCopyToClipboard(obj As Object) As Boolean
            Return Log.Count > 0
        End Function

#End Region

#Region "ClearListCommand"
        Private _clearListCommand As ICommand
        Public ReadOnly Property ClearListCommand() As ICommand
            Get
                If _clearListCommand Is Nothing Then
                    _clearListCommand = New RelayCommand(AddressOf ClearList, AddressOf CanClearList)
                End If

                Return _clearListCommand
            End Get
        End Property

        Private Sub ClearList(obj As Object)
            Log.Clear()
        End Sub

        Private Function CanClearList(obj As Object) As Boolean
            Return Log.Count > 0
        End Function

#End Region

    End Class
End Namespace
