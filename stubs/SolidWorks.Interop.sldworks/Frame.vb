' Stand-in for the CAD host's main window and its parts (SolidWorks.Interop.sldworks Frame, ModelWindow,
' TaskpaneView, UserProgressBar). The main window is a hidden form whose handle owns the add-ins' dialogs;
' the frame lists a model window per open document, the status bar and progress bar keep their last text and position.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface IFrame
        Function GetHWnd() As Integer
        ReadOnly Property ModelWindows As Object
        Sub SetStatusBarText(Text As String)
    End Interface

    Partial Public Interface Frame
        Inherits IFrame
    End Interface

    Partial Public Class FrameClass
        Implements Frame

        Private ReadOnly _app As SldWorksClass
        Public Property StatusBarText As String

        Friend Sub New(app As SldWorksClass)
            _app = app
        End Sub

        ''' <summary>The host's main window: a real window, never shown, that owns the add-ins' dialogs.</summary>
        Private _window As Windows.Forms.Form

        Public Function GetHWnd() As Integer Implements IFrame.GetHWnd
            If _window Is Nothing Then _window = New Windows.Forms.Form With {.Text = "SOLIDWORKS", .ShowInTaskbar = False}
            Return _window.Handle.ToInt32()
        End Function

        Public ReadOnly Property ModelWindows As Object Implements IFrame.ModelWindows
            Get
                If _app.Documents.Count = 0 Then Return Nothing
                Return _app.Documents.Select(Function(d) CObj(New ModelWindowClass With {.ModelDoc = d})).ToArray()
            End Get
        End Property

        Public Sub SetStatusBarText(Text As String) Implements IFrame.SetStatusBarText
            StatusBarText = Text
        End Sub

    End Class

    Partial Public Interface IModelWindow
        ReadOnly Property ModelDoc As ModelDoc2
    End Interface

    Partial Public Interface ModelWindow
        Inherits IModelWindow
    End Interface

    Partial Public Class ModelWindowClass
        Implements ModelWindow
        Public Property ModelDoc As ModelDoc2 Implements IModelWindow.ModelDoc
    End Class

    Partial Public Interface ITaskpaneView
        Function AddControl(ProgId As String, LicenseKey As String) As Object
        Function DeleteView() As Boolean
    End Interface

    Partial Public Interface TaskpaneView
        Inherits ITaskpaneView
    End Interface

    ''' <summary>A task pane: AddControl creates the control class named by its ProgId (as CreateObject does).</summary>
    Partial Public Class TaskpaneViewClass
        Implements TaskpaneView

        Public Property Control As Object

        Public Function AddControl(ProgId As String, LicenseKey As String) As Object Implements ITaskpaneView.AddControl
            Control = Interaction.CreateObject(ProgId)
            Return Control
        End Function

        Public Function DeleteView() As Boolean Implements ITaskpaneView.DeleteView
            TryCast(Control, IDisposable)?.Dispose()
            Control = Nothing
            Return True
        End Function

    End Class

    Partial Public Interface IUserProgressBar
        Function Start(Lower As Integer, Upper As Integer, Title As String) As Boolean
        Function UpdateProgress(Position As Integer) As Boolean
        Function [End]() As Boolean
    End Interface

    Partial Public Interface UserProgressBar
        Inherits IUserProgressBar
    End Interface

    Partial Public Class UserProgressBarClass
        Implements UserProgressBar

        Public Property Position As Integer
        Public Property Title As String

        Public Function Start(Lower As Integer, Upper As Integer, Title As String) As Boolean Implements IUserProgressBar.Start
            Me.Title = Title
            Position = Lower
            Return True
        End Function

        Public Function UpdateProgress(Position As Integer) As Boolean Implements IUserProgressBar.UpdateProgress
            Me.Position = Position
            Return True
        End Function

        Public Function [End]() As Boolean Implements IUserProgressBar.End
            Title = Nothing
            Return True
        End Function

    End Class

End Namespace
