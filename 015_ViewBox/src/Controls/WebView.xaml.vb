' Hosts a WebView2 browser, created in code, as the first child of GridWebView, with its user data
' folder placed beside the settings file. It exposes a two-way bindable Source that is passed on
' to the browser. If browser start-up fails, it shows an error text instead. Both the Source
' callback and the failure handler assume the browser is Children(0).
Imports SOLROTIA.FrameWork.MVVM
Imports Microsoft.Web.WebView2.Core
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Namespace Controls
Public Class WebView

    Public Sub New()
        InitializeComponent()

        Dim td = New Microsoft.Web.WebView2.Wpf.WebView2()
        ' Set before the browser initialises, so its data lands in a WebView2 folder next to the
        ' configuration file.
        td.CreationProperties = New Microsoft.Web.WebView2.Wpf.CoreWebView2CreationProperties With {.UserDataFolder = IO.Path.Combine(IO.Path.GetDirectoryName(ViewBoxUserSettings.ConfigFilePath), "WebView2")}

        AddHandler td.SourceChanged, AddressOf WebView2_SourceChanged
        AddHandler td.CoreWebView2InitializationCompleted, AddressOf WebView2_CoreWebView2InitializationCompleted

        Me.GridWebView.Children.Add(td)
    End Sub

    Public Shared ReadOnly SourceProperty As System.Windows.DependencyProperty = DependencyProperty.Register("Source", GetType(System.Uri), GetType(WebView), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = New PropertyChangedCallback(AddressOf SourcePropertyChanged)})

    Public Property Source As Uri
        Get
            Return CType(GetValue(SourceProperty), Uri)
        End Get
        Set(ByVal value As Uri)
            SetValue(SourceProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' A null Uri is ignored and the current page stays. A Uri whose OriginalString matches the
    ''' browser's current one is not set again, so the same address does not trigger another
    ''' navigation.
    ''' </summary>
    Private Shared Sub SourcePropertyChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim this As WebView = DirectCast(d, WebView)
        Dim browser As Microsoft.Web.WebView2.Wpf.WebView2 = TryCast(this.GridWebView.Children(0), Microsoft.Web.WebView2.Wpf.WebView2)
        If browser IsNot Nothing Then
            Dim td As Uri = TryCast(e.NewValue, Uri)
            If td IsNot Nothing AndAlso (browser.Source Is Nothing OrElse Not browser.Source.OriginalString.Equals(td.OriginalString)) Then
                browser.Source = td
            End If
        End If
    End Sub

    Private Sub WebView2_SourceChanged(ByVal sender As Object, ByVal e As CoreWebView2SourceChangedEventArgs)
    End Sub

    ''' <summary>
    ''' On failure, hides the browser and adds a centred, wrapped text showing the exception
    ''' message, or a fixed text when there is none.
    ''' </summary>
    Private Sub WebView2_CoreWebView2InitializationCompleted(ByVal sender As Object, ByVal e As CoreWebView2InitializationCompletedEventArgs)
        If (Not e.IsSuccess) Then
            Dim textBlock = New TextBlock() With {.Visibility = Visibility.Visible, .HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center, .TextWrapping = TextWrapping.Wrap}
            If Not e.InitializationException Is Nothing Then
                textBlock.Text = e.InitializationException.Message
            Else
                textBlock.Text = "ERROR initialisation"
            End If

            Me.GridWebView.Children(0).Visibility = Visibility.Collapsed
            Me.GridWebView.Children.Add(textBlock)
        End If
    End Sub
End Class
End Namespace
