Imports QuateTor.JobWorks.AppSettings

''' <summary>
''' Reads and writes the job list file (Jobs.xml): one Job element per job with an element per
''' public property, except those marked IgnoreSave.
''' </summary>
Friend NotInheritable Class XmlUtils

    ''' <summary>
    ''' Selects the public properties that can both be read and written and are not marked
    ''' IgnoreSave. Loading and saving share this list, so the element names written are the ones
    ''' read back.
    ''' </summary>
    Private Shared Function Stored() As IEnumerable(Of Reflection.PropertyInfo)
        Return GetType(Jobs.JobItem).GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso Not p.IsDefined(GetType(IgnoreSaveAttribute), False))
    End Function

    Public Shared Sub LoadXml(file As String, jobs As Jobs.Jobs)
        ' The list is cleared before the file is read, so it is empty even if XElement.Load throws
        ' on a missing or malformed file.
        jobs.Clear()
        For Each e In XElement.Load(file).Elements("Job")
            Dim item As New Jobs.JobItem()
            For Each p In Stored()
                Dim v = e.Element(p.Name)
                ' A property with no element keeps the new JobItem's default value. Values are
                ' parsed with the invariant culture, matching SaveXml, so "1.5" reads the same on
                ' any locale.
                If v IsNot Nothing Then p.SetValue(item, Convert.ChangeType(v.Value, p.PropertyType, Globalization.CultureInfo.InvariantCulture))
            Next
            jobs.Add(item)
        Next
    End Sub

    Public Shared Sub SaveXml(file As String, jobs As Jobs.Jobs)
        Dim root As New XElement("Jobs", jobs.Select(Function(j) New XElement("Job", Stored().Select(Function(p) New XElement(p.Name, Convert.ToString(p.GetValue(j), Globalization.CultureInfo.InvariantCulture))))))
        ' Creates the target folder, so saving to a folder that does not exist yet works.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        root.Save(file)
    End Sub

End Class
