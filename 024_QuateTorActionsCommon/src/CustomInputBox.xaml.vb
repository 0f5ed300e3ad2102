Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows

Public Class CustomInputBox
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Views bind through this event, so every setter below raises it after storing the new value,
    ''' passing the name a binding listens for.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Defaults apply until the caller sets them: a single-line, plain-text prompt with an empty
    ''' answer and no button pressed yet.
    ''' </summary>
    Private _title As String = "QuateTor"
    Private _message As String = ""
    Private _multiline As Boolean = False
    Private _password As Boolean = False
    Private _inputText As String = String.Empty
    Private _buttonResult As MsgBoxAct.ResultEnum = MsgBoxAct.ResultEnum.None

    Public Property Title() As String
        Get
            Return Me._title
        End Get
        Set(ByVal value As String)
            Me._title = value
            OnPropertyChanged("Title")
        End Set
    End Property

    Public Property Message() As String
        Get
            Return Me._message
        End Get
        Set(ByVal value As String)
            Me._message = value
            OnPropertyChanged("Message")
        End Set
    End Property

    Public Property Multiline As Boolean
        Get
            Return Me._multiline
        End Get
        Set(value As Boolean)
            _multiline = value
            OnPropertyChanged("Multiline")
        End Set
    End Property

    ''' <summary>
    ''' The setter announces only the two visibility properties, since those are what a view bound
    ''' to them must re-read when the mode flips.
    ''' </summary>
    Public Property Password As Boolean
        Get
            Return Me._password
        End Get
        Set(value As Boolean)
            _password = value
            OnPropertyChanged("InputBoxVisibility")
            OnPropertyChanged("PasswordBoxVisibility")
        End Set
    End Property

    ''' <summary>
    ''' Exactly one of this and PasswordBoxVisibility is Visible at any time: True gives Collapsed
    ''' here and Visible there, False the reverse.
    ''' </summary>
    Public ReadOnly Property InputBoxVisibility As Visibility
        Get
            If Me.Password Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property

    Public ReadOnly Property PasswordBoxVisibility As Visibility
        Get
            If Me.Password Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property

    Public Property InputText() As String
        Get
            Return Me._inputText
        End Get
        Set(ByVal value As String)
            Me._inputText = value
            OnPropertyChanged("InputText")
        End Set
    End Property

    ''' <summary>
    ''' Stays None until a button handler in the window writes Ok or Cancel here, just before the
    ''' window closes.
    ''' </summary>
    Public Property ButtonResult() As MsgBoxAct.ResultEnum
        Get
            Return Me._buttonResult
        End Get
        Set(ByVal value As MsgBoxAct.ResultEnum)
            Me._buttonResult = value
            OnPropertyChanged("ButtonResult")
        End Set
    End Property
End Class

Friend Class CustomInputBoxWindow

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Delegate Sub WindowCloseDelegate()
    ''' <summary>
    ''' Can be called from any thread; off the UI thread it re-enters itself through
    ''' Dispatcher.Invoke, which blocks until the window has closed.
    ''' </summary>
    Public Sub WindowClose()
        If Me.Dispatcher.CheckAccess = False Then
            Me.Dispatcher.Invoke(New WindowCloseDelegate(AddressOf WindowClose))
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Once the data object arrives, focus goes to whichever box the Password flag makes visible,
    ''' so the user can type at once.
    ''' </summary>
    Private Sub Window_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        Dim customInputBoxdata = TryCast(Me.DataContext, CustomInputBox)

        If customInputBoxdata IsNot Nothing Then
            If customInputBoxdata.Password Then
                PasswordBox.Focus()
            Else
                InputBox.Focus()
            End If
        End If
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim result As MsgBoxAct.ResultEnum = MsgBoxAct.ResultEnum.None

        ' Select Case True matches the first case whose test is True; a sender that is neither
        ' button leaves the result at None.
        Select Case True
            Case sender Is Button_Cancel
                result = MsgBoxAct.ResultEnum.Cancel
            Case sender Is Button_OK
                result = MsgBoxAct.ResultEnum.Ok
        End Select

        Dim customInputBoxdata = TryCast(Me.DataContext, CustomInputBox)

        ' Without a CustomInputBox as DataContext nothing is recorded and the window stays open.
        If customInputBoxdata IsNot Nothing Then
            customInputBoxdata.ButtonResult = result
            WindowClose()
        End If
    End Sub

    Private Sub InputBox_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs)
        Dim customInputBoxdata = TryCast(Me.DataContext, CustomInputBox)

        ' In single-line mode Enter acts like clicking OK; in multiline mode the key is left to
        ' the text box so it can insert a new line.
        If customInputBoxdata IsNot Nothing AndAlso customInputBoxdata.Multiline = False _
            AndAlso e.Key = Input.Key.Return Then
            Button_Click(Button_OK, New RoutedEventArgs())
        End If
    End Sub

    ''' <summary>
    ''' PasswordBox.Password is not a dependency property and cannot be bound, so each change is
    ''' copied into InputText by hand.
    ''' </summary>
    Private Sub PasswordBox_PasswordChanged(sender As Object, e As RoutedEventArgs)
        Dim customInputBoxdata = TryCast(Me.DataContext, CustomInputBox)

        If customInputBoxdata IsNot Nothing Then
            customInputBoxdata.InputText = PasswordBox.Password
        End If
    End Sub

End Class
