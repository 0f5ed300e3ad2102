''' <summary>
''' Holds the state shown by a custom message box and raises PropertyChanged on each change so bound
''' controls refresh. Most setters store the value and raise an event named after the property.
''' Style and Button also derive other state: assigning Style picks a system icon and sets icon
''' visibility, and assigning Button sets the six button visibilities. Callers therefore set these
''' two rather than the derived properties. The window writes ButtonResult and ButtonEnabled back
''' into this same object when a button is clicked, which is how the choice reaches the code that
''' created it.
''' </summary>
Public Class CustomMessageBoxData
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name. Each string passed in must match its property
    ''' name exactly, or bindings to that property will not refresh.
    ''' </summary>
    Private Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Caption used when the caller never assigns Title.
    ''' </summary>
    Private _title As String = "QuateTor"
    Public Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            Me._title = value
            Me.OnPropertyChanged("Title")
        End Set
    End Property

    Private _message As String = ""
    Public Property Message As String
        Get
            Return _message
        End Get
        Set(value As String)
            Me._message = value
            Me.OnPropertyChanged("Message")
        End Set
    End Property

    Private _messageVisible As Windows.Visibility = Windows.Visibility.Visible
    Public Property MessageVisible As Windows.Visibility
        Get
            Return _messageVisible
        End Get
        Set(value As Windows.Visibility)
            Me._messageVisible = value
            Me.OnPropertyChanged("MessageVisible")
        End Set
    End Property

    ''' <summary>
    ''' No range is enforced; any integer assigned is stored and announced as is.
    ''' </summary>
    Private _progress As Integer = 0
    Public Property Progress As Integer
        Get
            Return _progress
        End Get
        Set(value As Integer)
            Me._progress = value
            Me.OnPropertyChanged("Progress")
        End Set
    End Property

    Private _progressVisible As Windows.Visibility = Windows.Visibility.Visible
    Public Property ProgressVisible As Windows.Visibility
        Get
            Return _progressVisible
        End Get
        Set(value As Windows.Visibility)
            Me._progressVisible = value
            Me.OnPropertyChanged("ProgressVisible")
        End Set
    End Property

    Private _style As MsgBoxAct.StyleEnum = MsgBoxAct.StyleEnum.None
    Public Property Style As MsgBoxAct.StyleEnum
        Get
            Return Me._style
        End Get
        Set(value As MsgBoxAct.StyleEnum)
            Me._style = value
            Me.OnPropertyChanged("Style")
            ' SetIcon writes the _icon field directly, so the Icon setter and its event are
            ' bypassed. The explicit Icon notification that follows is what tells bindings the
            ' icon changed, and it must come after SetIcon so they read the new value.
            Me.SetIcon(value)
            Me.OnPropertyChanged("Icon")
        End Set
    End Property

    Private _icon As Drawing.Icon = Nothing
    ''' <summary>
    ''' Assigning Icon directly raises only its own event and leaves IconVisible unchanged; only the
    ''' Style path keeps the two in step.
    ''' </summary>
    Public Property Icon As Drawing.Icon
        Get
            Return Me._icon
        End Get
        Set(value As Drawing.Icon)
            Me._icon = value
            Me.OnPropertyChanged("Icon")
        End Set
    End Property

    ''' <summary>
    ''' Maps a style to a system icon and sets IconVisible to match. The field is cleared first so
    ''' that a style with no case, such as None, removes any earlier icon. For example, Question
    ''' followed by None leaves _icon Nothing and IconVisible Collapsed.
    ''' </summary>
    Private Sub SetIcon(style As MsgBoxAct.StyleEnum)
        Me._icon = Nothing
        Select Case style
            Case MsgBoxAct.StyleEnum.Exclamation
                Me._icon = System.Drawing.SystemIcons.Exclamation
            Case MsgBoxAct.StyleEnum.Critical
                Me._icon = System.Drawing.SystemIcons.Error
            Case MsgBoxAct.StyleEnum.Information
                Me._icon = System.Drawing.SystemIcons.Information
            Case MsgBoxAct.StyleEnum.Question
                Me._icon = System.Drawing.SystemIcons.Question
        End Select
        If Me._icon Is Nothing Then
            Me.IconVisible = Windows.Visibility.Collapsed
        Else
            Me.IconVisible = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Starts Collapsed, which matches the Nothing icon and the None style until Style is assigned.
    ''' </summary>
    Private _iconVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property IconVisible As Windows.Visibility
        Get
            Return Me._iconVisible
        End Get
        Set(value As Windows.Visibility)
            Me._iconVisible = value
            Me.OnPropertyChanged("IconVisible")
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it starts at the enum's zero value. SetButtons runs only when Button
    ''' is assigned, so until then all six buttons keep their Collapsed defaults.
    ''' </summary>
    Private _button As MsgBoxAct.ButtonEnum

    Public Property Button As MsgBoxAct.ButtonEnum
        Get
            Return Me._button
        End Get
        Set(value As MsgBoxAct.ButtonEnum)
            Me._button = value
            Me.OnPropertyChanged("Button")
            ' Me.Button reads back the value just stored, so this passes the new selection.
            Me.SetButtons(Me.Button)
        End Set
    End Property

    ''' <summary>
    ''' The window sets this False after a click is recorded.
    ''' </summary>
    Private _buttonEnabled As Boolean = True
    Public Property ButtonEnabled As Boolean
        Get
            Return Me._buttonEnabled
        End Get
        Set(value As Boolean)
            Me._buttonEnabled = value
            Me.OnPropertyChanged("ButtonEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Stays None until the window records a clicked button.
    ''' </summary>
    Private _buttonResult As MsgBoxAct.ResultEnum = MsgBoxAct.ResultEnum.None
    Public Property ButtonResult As MsgBoxAct.ResultEnum
        Get
            Return Me._buttonResult
        End Get
        Set(value As MsgBoxAct.ResultEnum)
            Me._buttonResult = value
            Me.OnPropertyChanged("ButtonResult")
        End Set
    End Property

    ''' <summary>
    ''' When True, the window closes itself after recording a click. When False, it stays open and
    ''' only ButtonResult and ButtonEnabled change.
    ''' </summary>
    Private _exitOnButton As Boolean = False
    Public Property ExitOnButton As Boolean
        Get
            Return Me._exitOnButton
        End Get
        Set(value As Boolean)
            Me._exitOnButton = value
            Me.OnPropertyChanged("ExitOnButton")
        End Set
    End Property

    Private _buttonCancelVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property ButtonCancelVisible As Windows.Visibility
        Get
            Return Me._buttonCancelVisible
        End Get
        Set(value As Windows.Visibility)
            Me._buttonCancelVisible = value
            Me.OnPropertyChanged("ButtonCancelVisible")
        End Set
    End Property

    Private _buttonIgnoreVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property ButtonIgnoreVisible As Windows.Visibility
        Get
            Return Me._buttonIgnoreVisible
        End Get
        Set(value As Windows.Visibility)
            Me._buttonIgnoreVisible = value
            Me.OnPropertyChanged("ButtonIgnoreVisible")
        End Set
    End Property

    Private _buttonRetryVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property ButtonRetryVisible As Windows.Visibility
        Get
            Return Me._buttonRetryVisible
        End Get
        Set(value As Windows.Visibility)
            Me._buttonRetryVisible = value
            Me.OnPropertyChanged("ButtonRetryVisible")
        End Set
    End Property
    Private _buttonOkVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property ButtonOkVisible As Windows.Visibility
        Get
            Return Me._buttonOkVisible
        End Get
        Set(value As Windows.Visibility)
            Me._buttonOkVisible = value
            Me.OnPropertyChanged("ButtonOkVisible")
        End Set
    End Property

    Private _buttonNoVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property ButtonNoVisible As Windows.Visibility
        Get
            Return Me._buttonNoVisible
        End Get
        Set(value As Windows.Visibility)
            Me._buttonNoVisible = value
            Me.OnPropertyChanged("ButtonNoVisible")
        End Set
    End Property

    Private _buttonYesVisible As Windows.Visibility = Windows.Visibility.Collapsed
    Public Property ButtonYesVisible As Windows.Visibility
        Get
            Return Me._buttonYesVisible
        End Get
        Set(value As Windows.Visibility)
            Me._buttonYesVisible = value
            Me.OnPropertyChanged("ButtonYesVisible")
        End Set
    End Property

    ''' <summary>
    ''' Each matching case writes all six visibility properties, so the previous selection is fully
    ''' replaced. A value with no case, such as None, leaves every visibility as it was. Calling
    ''' this directly changes what is shown without changing Button. Example: OkCancel shows Ok and
    ''' Cancel and collapses Yes, No, Ignore and Retry.
    ''' </summary>
    Public Sub SetButtons(button As MsgBoxAct.ButtonEnum)
        Select Case button
            ' There is no separate Abort visibility; this set shows the Cancel button alongside
            ' Retry and Ignore.
            Case MsgBoxAct.ButtonEnum.AbortRetryIgnore
                Me.ButtonCancelVisible = Windows.Visibility.Visible
                Me.ButtonIgnoreVisible = Windows.Visibility.Visible
                Me.ButtonRetryVisible = Windows.Visibility.Visible
                Me.ButtonOkVisible = Windows.Visibility.Collapsed
                Me.ButtonYesVisible = Windows.Visibility.Collapsed
                Me.ButtonNoVisible = Windows.Visibility.Collapsed
            Case MsgBoxAct.ButtonEnum.Ok
                Me.ButtonOkVisible = Windows.Visibility.Visible
                Me.ButtonYesVisible = Windows.Visibility.Collapsed
                Me.ButtonNoVisible = Windows.Visibility.Collapsed
                Me.ButtonCancelVisible = Windows.Visibility.Collapsed
                Me.ButtonIgnoreVisible = Windows.Visibility.Collapsed
                Me.ButtonRetryVisible = Windows.Visibility.Collapsed
            Case MsgBoxAct.ButtonEnum.OkCancel
                Me.ButtonOkVisible = Windows.Visibility.Visible
                Me.ButtonCancelVisible = Windows.Visibility.Visible
                Me.ButtonYesVisible = Windows.Visibility.Collapsed
                Me.ButtonNoVisible = Windows.Visibility.Collapsed
                Me.ButtonIgnoreVisible = Windows.Visibility.Collapsed
                Me.ButtonRetryVisible = Windows.Visibility.Collapsed
            Case MsgBoxAct.ButtonEnum.RetryCancel
                Me.ButtonCancelVisible = Windows.Visibility.Visible
                Me.ButtonRetryVisible = Windows.Visibility.Visible
                Me.ButtonYesVisible = Windows.Visibility.Collapsed
                Me.ButtonNoVisible = Windows.Visibility.Collapsed
                Me.ButtonOkVisible = Windows.Visibility.Collapsed
                Me.ButtonIgnoreVisible = Windows.Visibility.Collapsed
            Case MsgBoxAct.ButtonEnum.YesNo
                Me.ButtonYesVisible = Windows.Visibility.Visible
                Me.ButtonNoVisible = Windows.Visibility.Visible
                Me.ButtonOkVisible = Windows.Visibility.Collapsed
                Me.ButtonCancelVisible = Windows.Visibility.Collapsed
                Me.ButtonIgnoreVisible = Windows.Visibility.Collapsed
                Me.ButtonRetryVisible = Windows.Visibility.Collapsed
            Case MsgBoxAct.ButtonEnum.YesNoCancel
                Me.ButtonYesVisible = Windows.Visibility.Visible
                Me.ButtonNoVisible = Windows.Visibility.Visible
                Me.ButtonCancelVisible = Windows.Visibility.Visible
                Me.ButtonOkVisible = Windows.Visibility.Collapsed
                Me.ButtonIgnoreVisible = Windows.Visibility.Collapsed
                Me.ButtonRetryVisible = Windows.Visibility.Collapsed
        End Select
    End Sub
End Class
