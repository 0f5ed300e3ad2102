Namespace AppSettings

    ''' <summary>Marks a property that the job list file (XmlUtils.SaveXml) does not store.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class IgnoreSaveAttribute
        Inherits Attribute
    End Class

End Namespace
