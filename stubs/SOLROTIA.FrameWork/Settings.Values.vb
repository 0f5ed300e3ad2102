' Stand-in for the maker framework's settings store (SOLROTIA.FrameWork.Common.Settings), the members
' ViewBox calls: properties marked SettingsIgnore are neither read nor written, and single values are
' kept by key in the same file (<Value Key="...">text</Value>).
Namespace SOLROTIA.FrameWork.Common

    Partial Public Class Settings

        <AttributeUsage(AttributeTargets.Property)>
        Public Class SettingsIgnoreAttribute
            Inherits Attribute
        End Class

        Private Function ValueElement(root As XElement, key As String) As XElement
            Return root.Elements("Value").FirstOrDefault(Function(e) CStr(e.Attribute("Key")) = key)
        End Function

        ''' <summary>The value kept under key, converted to type; defaultValue when there is none.</summary>
        Public Function GetValue(key As String, type As Type, defaultValue As Object) As Object
            If Not IO.File.Exists(ConfigFilePath) Then Return defaultValue
            Dim e = ValueElement(XElement.Load(ConfigFilePath), key)
            If e Is Nothing Then Return defaultValue
            Return Convert.ChangeType(e.Value, type, Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Sub SetValue(key As String, value As Object)
            Dim root = If(IO.File.Exists(ConfigFilePath), XElement.Load(ConfigFilePath), New XElement("Settings"))
            Dim e = ValueElement(root, key)
            If e Is Nothing Then
                e = New XElement("Value", New XAttribute("Key", key))
                root.Add(e)
            End If
            e.Value = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ConfigFilePath))
            root.Save(ConfigFilePath)
        End Sub

    End Class

End Namespace
