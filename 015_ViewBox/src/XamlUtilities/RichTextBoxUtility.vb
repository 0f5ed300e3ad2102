Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.IO
Imports System.Text

Namespace XamlUtilities
''' <summary>
''' Holds only shared members for the attached property, so it cannot be instantiated.
''' </summary>
Public NotInheritable Class RichTextBoxUtility
    Private Sub New()

    End Sub

    ''' <summary>
    ''' The stored value is a FlowDocument, while the Get and Set accessors below convert it to and
    ''' from XAML text; each change of the value runs DocumentXamlPropertyChanged.
    ''' </summary>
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
        Dim doc As FlowDocument = TryCast(obj.GetValue(DocumentXamlProperty), FlowDocument)
        If doc Is Nothing Then
            Return Nothing
        End If
        ' A range from ContentStart to ContentEnd covers the entire document.
        Dim range As New TextRange(doc.ContentStart, doc.ContentEnd)
        Using stream As New MemoryStream()
            ' Serializes that range in the Xaml data format, and the bytes are then decoded as
            ' UTF-8 text.
            range.Save(stream, DataFormats.Xaml)
            Return Encoding.UTF8.GetString(stream.ToArray())
        End Using
    End Function
    Public Shared Sub SetDocumentXaml(ByVal obj As DependencyObject, ByVal value As String)
        ' Nothing or an empty string clears the stored value, and the change handler then leaves
        ' the box showing its current document.
        If String.IsNullOrEmpty(value) Then
            obj.SetValue(DocumentXamlProperty, Nothing)
            Return
        End If
        Dim doc As New FlowDocument()
        Dim range As New TextRange(doc.ContentStart, doc.ContentEnd)
        Using stream As New MemoryStream(Encoding.UTF8.GetBytes(value))
            ' Parses the UTF-8 bytes as XAML into the full range of the new, empty document.
            range.Load(stream, DataFormats.Xaml)
        End Using
        ' Storing the new document runs the change handler, which displays it in a RichTextBox
        ' target.
        obj.SetValue(DocumentXamlProperty, doc)
    End Sub
End Class
End Namespace
