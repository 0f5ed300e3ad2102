''' <summary>
''' WPF application class whose Info property builds a new AssemblyInfo from the executing assembly
''' on every read, giving access to its metadata such as title and version.
''' </summary>
Friend Class Application
  Inherits System.Windows.Application

  Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
    <DebuggerHidden>
    Get
      Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
    End Get
  End Property
End Class
