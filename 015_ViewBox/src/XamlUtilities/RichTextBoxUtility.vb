Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Namespace XamlUtilities
''' <summary>
''' Holds only shared members for the attached property, so it cannot be instantiated.
''' </summary>
Public NotInheritable Class RichTextBoxUtility
    Private Sub New()

    End Sub

    Public Shared ReadOnly DocumentXamlProperty As DependencyProperty =
         DependencyProperty.RegisterAttached("DocumentXaml", GetType(FlowDocument), GetType(RichTextBoxUtility), New UIPropertyMetadata(Nothing, AddressOf DocumentXamlPropertyChanged))
    ''' <summary>
    ''' Only a RichTextBox target is handled.
    ''' </summary>
    Private Shared Sub DocumentXamlPropertyChanged(ByVal o As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim rtb As RichTextBox = TryCast(o, RichTextBox)

        If rtb IsNot Nothing Then
            Dim doc As FlowDocument = TryCast(e.NewValue, FlowDocument)

            ' Only a non-null FlowDocument replaces the content. Setting Nothing leaves the
            ' current document displayed.
            If doc IsNot Nothing Then
                rtb.Document = doc
            End If
        End If
    End Sub

    Public Shared Function GetDocumentXaml(ByVal obj As DependencyObject) As String
        Return CStr(obj.GetValue(DocumentXamlProperty))
    End Function
    Public Shared Sub SetDocumentXaml(ByVal obj As DependencyObject, ByVal value As String)
        obj.SetValue(DocumentXamlProperty, value)
    End Sub
End Class
End Namespace
