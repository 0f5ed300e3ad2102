Imports System.ComponentModel

Namespace Printing

    ''' <summary>
    ''' Drop-down list of PrintPdf's printer, tray and scaling properties, each with its own values:
    ''' A0PrinterName lists InstalledPrinters, A0PaperSource lists A0PaperSources, A0Scaling lists
    ''' DinFormats.
    ''' </summary>
    Public Class ListIndividualTypeConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
            Dim action As Object = context.Instance
            ' a property grid of the job editor shows the action through a wrapper with Instance
            If Not TypeOf action Is PrintPdf Then action = action.Instance
            Dim name = context.PropertyDescriptor.Name
            Dim values As List(Of String)
            If name.EndsWith("PrinterName") Then
                values = DirectCast(action, PrintPdf).InstalledPrinters
            ElseIf name.EndsWith("Scaling") Then
                values = DirectCast(action, PrintPdf).DinFormats
            Else
                values = CallByName(action, name & "s", CallType.Get)
            End If
            Return New StandardValuesCollection(values)
        End Function
    End Class

End Namespace
