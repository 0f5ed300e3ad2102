' Picks an icon image for a bound SolidWorks document in a WPF binding. Parts and assemblies get a
' BitmapImage loaded from a relative resource URI. Any other document type, a non-ModelDoc2 value
' or null yields Nothing, which leaves the bound image empty. ConvertBack returns its input
' unchanged.
Imports QuateTor.JobWorks.Jobs
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media.Imaging

Namespace Converters
  Class ObjecticonConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
      Dim returnvalue As Object = Nothing
      Dim swDoc As SolidWorks.Interop.sldworks.ModelDoc2

      If Not value Is Nothing And TypeOf (value) Is SolidWorks.Interop.sldworks.ModelDoc2 Then
        swDoc = CType(value, SolidWorks.Interop.sldworks.ModelDoc2)
        ' GetType here is the SolidWorks document method that returns the document type code,
        ' which is matched against swDocumentTypes_e; it is not Object.GetType.
        Select Case swDoc.GetType()
          Case Is = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART
            ' A new BitmapImage is created on every conversion; nothing is cached between calls.
            returnvalue = New BitmapImage(New Uri("Resources/SW Part.png", UriKind.Relative))
          Case Is = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY
            returnvalue = New BitmapImage(New Uri("Resources/SW Assembly.png", UriKind.Relative))
          Case Else
            returnvalue = Nothing
        End Select
      End If

      Return returnvalue
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
      Return value
    End Function
  End Class
End Namespace
