' Provides an attached string property, BindableSource, so a binding can drive a WebBrowser's
' navigation. WebBrowser.Source is not a dependency property. The class cannot be instantiated and
' only carries the shared members.
Imports System.Windows
Imports System.Windows.Controls

Namespace XamlUtilities
Public NotInheritable Class WebBrowserUtility
    Private Sub New()

    End Sub

    Public Shared ReadOnly BindableSourceProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("BindableSource", GetType(String), GetType(WebBrowserUtility), New UIPropertyMetadata(Nothing, AddressOf BindableSourcePropertyChanged))

    Public Shared Function GetBindableSource(ByVal obj As DependencyObject) As String
        Return CStr(obj.GetValue(BindableSourceProperty))
    End Function
    Public Shared Sub SetBindableSource(ByVal obj As DependencyObject, ByVal value As String)
        obj.SetValue(BindableSourceProperty, value)
    End Sub

    Public Shared Sub BindableSourcePropertyChanged(ByVal o As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim browser As WebBrowser = TryCast(o, WebBrowser)
        If browser IsNot Nothing Then
            Dim uri As String = TryCast(e.NewValue, String)
            ' A null or empty string navigates to Nothing, giving a blank page. Any other value
            ' must form an absolute URI, or the Uri constructor throws.
            browser.Navigate(If([String].IsNullOrEmpty(uri), Nothing, New Uri(uri)))
        End If
    End Sub
End Class
End Namespace
