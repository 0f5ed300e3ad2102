' Turns a bound job object into display text for a WPF binding. A non-null value shows its Name,
' and null shows the localized job placeholder from the resources. ConvertBack returns its input
' unchanged.
Imports QuateTor.JobWorks.Jobs
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters
  Class JobNameConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
      Dim returnvalue As String

      If Not value Is Nothing Then
        ' Name is resolved at run time through late binding on Object, so any bound type that
        ' exposes Name works here.
        returnvalue = value.Name
      Else
        returnvalue = My.Resources.Language.TaskPaneView_JobPlaceHolder
      End If

      Return returnvalue
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
      Return value
    End Function
  End Class
End Namespace
