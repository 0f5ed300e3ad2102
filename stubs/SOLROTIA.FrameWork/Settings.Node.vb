' Stand-in for the maker framework's settings store (SOLROTIA.FrameWork.Common.Settings) kept in a node
' of an XML document, as the SWOOD options are: one child element per property; the document is saved
' by its owner.
Imports System.Xml

Namespace SOLROTIA.FrameWork.Common

    Partial Public Class Settings

        Private ReadOnly _node As XmlNode

        Public Sub New(xmlDoc As XmlDocument, node As XmlNode)
            _node = node
        End Sub

        ''' <summary>A stored text as a value of the type (enums by name, Boolean also as a number);
        ''' an empty text gives Nothing, a text of another form throws.</summary>
        Public Shared Function ConvertFromString(value As String, type As Type) As Object
            If String.IsNullOrEmpty(value) AndAlso type IsNot GetType(String) Then Return Nothing
            If type.IsEnum Then Return [Enum].Parse(type, value, True)
            Dim number As Double
            If type Is GetType(Boolean) AndAlso Double.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return number <> 0
            Return Convert.ChangeType(value, type, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Sub ReadNodeProperties(obj As Object)
            For Each p In Properties(obj)
                Dim e = _node.SelectSingleNode(p.Name)
                If e IsNot Nothing Then p.SetValue(obj, If(p.PropertyType.IsEnum, [Enum].Parse(p.PropertyType, e.InnerText),
                                                        Convert.ChangeType(e.InnerText, p.PropertyType, Globalization.CultureInfo.InvariantCulture)))
            Next
        End Sub

        Private Sub WriteNodeProperties(obj As Object)
            For Each p In Properties(obj).Where(Function(x) Not x.IsDefined(GetType(SettingsReadonlyAttribute), False))
                Dim e = _node.SelectSingleNode(p.Name)
                If e Is Nothing Then e = _node.AppendChild(_node.OwnerDocument.CreateElement(p.Name))
                e.InnerText = Convert.ToString(p.GetValue(obj), Globalization.CultureInfo.InvariantCulture)
            Next
        End Sub

    End Class

End Namespace
