' Shows a CustomMessageBoxData through data binding and turns a button click into a result stored
' back in that data. Button_Click identifies the clicked button, writes ButtonResult and turns
' ButtonEnabled off. It closes the window only when ExitOnButton is set. WindowClose may be called
' from any thread and marshals itself to the window's dispatcher. The two converters serve the
' bindings: one turns a system icon into an image source, the other hides an element when the
' button set is None.
Imports System
Imports System.ComponentModel
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports QuateTor.Interfaces

Partial Friend Class CustomMessageBoxWindow
    Inherits System.Windows.Window

    Private Delegate Sub WindowCloseDelegate()

    ''' <summary>
    ''' Set by Window_Closing so that WindowClose returns at once after closing has begun.
    ''' </summary>
    Private _closed As Boolean = False

    Public Sub New(data As CustomMessageBoxData)
        Try
            InitializeComponent()
        Catch ex As Exception
            Throw
        End Try
        ' Set after InitializeComponent so the bindings resolve against the caller's data object,
        ' which is also where results are written.
        Me.DataContext = data
    End Sub

    Public Sub WindowClose()
        If Me._closed Then Return

        ' Close must run on the window's own thread. From any other thread, this synchronously
        ' invokes WindowClose again on the dispatcher, where CheckAccess passes.
        If Not Me.Dispatcher.CheckAccess Then
            Me.Dispatcher.Invoke(New WindowCloseDelegate(AddressOf WindowClose), New Object() {})
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Me._closed = True
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        ' Stays None if the sender is none of the six buttons.
        Dim result As MsgBoxAct.ResultEnum = MsgBoxAct.ResultEnum.None
        ' Select Case True compares the sender by reference to find which button raised the event.
        Select Case True
            Case sender Is Me.Button_Cancel
                result = MsgBoxAct.ResultEnum.Cancel
            Case sender Is Me.Button_Ignore
                result = MsgBoxAct.ResultEnum.Ignore
            Case sender Is Me.Button_No
                result = MsgBoxAct.ResultEnum.No
            Case sender Is Me.Button_OK
                result = MsgBoxAct.ResultEnum.Ok
            Case sender Is Me.Button_Retry
                result = MsgBoxAct.ResultEnum.Retry
            Case sender Is Me.Button_Yes
                result = MsgBoxAct.ResultEnum.Yes
        End Select
        Dim data As CustomMessageBoxData = TryCast(Me.DataContext, CustomMessageBoxData)

        If data IsNot Nothing Then
            data.ButtonResult = result
            ' With ExitOnButton False the window stays open, and the caller reads ButtonResult
            ' from the same data object.
            data.ButtonEnabled = False
            If data.ExitOnButton Then Me.WindowClose()
        End If
    End Sub

    Private Sub CustomMessageBoxWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' Any exception from Focus is ignored.
            Me.Focus()
        Catch ex As Exception

        End Try
    End Sub

End Class

Friend Class IconToImageConverter
    Implements System.Windows.Data.IValueConverter

#Region "IValueConverter"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If value IsNot Nothing Then
            ' value.Handle is resolved late-bound, so the Drawing.Icon from the Icon property
            ' works here. Int32Rect.Empty takes the whole icon at its own size.
            Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(value.Handle, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions)
        Else
            Return Nothing
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Bindings using this converter are one-way; nothing is converted back.
        Return Nothing
    End Function
#End Region
End Class

Friend Class ButtonToVisibleConverter
    Implements System.Windows.Data.IValueConverter

#Region "IValueConverter"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Only ButtonEnum.None collapses the element; Nothing and every other button set stay
        ' Visible.
        If value IsNot Nothing AndAlso value = MsgBoxAct.ButtonEnum.None Then
            Return Windows.Visibility.Collapsed
        Else
            Return Windows.Visibility.Visible
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function
#End Region
End Class
