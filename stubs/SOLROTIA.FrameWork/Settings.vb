' Stand-in for the maker framework's settings store (SOLROTIA.FrameWork.Common.Settings): the public
' properties of a class are read from and written to an XML file, one element per property.
' SettingsReadonly properties are read but never written; the stand-in has no cipher of the maker's,
' so SettingsCrypt properties are kept as they are given.
Namespace SOLROTIA.FrameWork.Common

    Public Class Settings

        Public Enum Destination
            LocalAppData
            User
            AllUsers
            CommonAppData = AllUsers
        End Enum

        <AttributeUsage(AttributeTargets.Property)>
        Public Class SettingsCryptAttribute
            Inherits Attribute
        End Class

        <AttributeUsage(AttributeTargets.Property)>
        Public Class SettingsReadonlyAttribute
            Inherits Attribute
        End Class

        Public ReadOnly Property ConfigFilePath As String

        Public Sub New(destination As Destination, application As String, name As String)
            Dim folder = Environment.GetFolderPath(If(destination = Destination.User, Environment.SpecialFolder.ApplicationData,
                                                   If(destination = Destination.AllUsers, Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolder.LocalApplicationData)))
            ConfigFilePath = IO.Path.Combine(folder, "SOLROTIA", application, name & ".config")
        End Sub

        Public Sub New(configFilePath As String)
            Me.ConfigFilePath = configFilePath
        End Sub

        Private Shared Function Properties(obj As Object) As IEnumerable(Of Reflection.PropertyInfo)
            Return obj.GetType().GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public).
                Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso Not p.IsDefined(GetType(SettingsIgnoreAttribute), False))
        End Function

        ''' <summary>Sets each property that the file holds; a missing file leaves the defaults.</summary>
        Public Sub ReadClassProperties(obj As Object)
            If _node IsNot Nothing Then ReadNodeProperties(obj) : Return
            If Not IO.File.Exists(ConfigFilePath) Then Return
            Dim root = XElement.Load(ConfigFilePath)
            For Each p In Properties(obj)
                Dim e = root.Element(p.Name)
                If e IsNot Nothing Then p.SetValue(obj, Convert.ChangeType(e.Value, p.PropertyType, Globalization.CultureInfo.InvariantCulture))
            Next
        End Sub

        ''' <summary>Writes every property but the SettingsReadonly ones, keeping what the file holds for those.</summary>
        Public Sub WriteClassProperties(obj As Object)
            If _node IsNot Nothing Then WriteNodeProperties(obj) : Return
            Dim root = If(IO.File.Exists(ConfigFilePath), XElement.Load(ConfigFilePath), New XElement("Settings"))
            For Each p In Properties(obj).Where(Function(x) Not x.IsDefined(GetType(SettingsReadonlyAttribute), False))
                root.SetElementValue(p.Name, Convert.ToString(p.GetValue(obj), Globalization.CultureInfo.InvariantCulture))
            Next
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ConfigFilePath))
            root.Save(ConfigFilePath)
        End Sub

    End Class

End Namespace
