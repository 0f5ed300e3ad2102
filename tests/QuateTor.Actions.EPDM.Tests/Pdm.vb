Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' The EPDM steps of the tests' jobs (run by JobRun). Each test gets a vault of its own in the vault
''' stand-in's folder (PDM_VAULTS), made before the job logs in.
''' </summary>
Friend Module Pdm

    Public ReadOnly Vaults As String = Path.Combine(Path.GetTempPath(), "qt-vaults-" & Guid.NewGuid().ToString("N"))

    Sub New()
        Environment.SetEnvironmentVariable("PDM_VAULTS", Vaults)
    End Sub

    ''' <summary>A new vault (its view folder) with the lines of Admin.txt; returns its name.</summary>
    Public Function NewVault(ParamArray admin As String()) As String
        Dim name As String = "V" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Directory.CreateDirectory(Path.Combine(Vaults, name))
        Directory.CreateDirectory(Path.Combine(Vaults, name & ".vault"))
        File.WriteAllLines(Path.Combine(Vaults, name & ".vault", "Admin.txt"), admin)
        Return name
    End Function

    ''' <summary>A step of the EPDM plug-in: the action's class name and its properties (name, value, ...).</summary>
    Public Function Act(type As String, ParamArray props As Object()) As XElement
        Return JobRun.Step("QuateTor.Actions.EPDM", type, props)
    End Function

    ''' <summary>The login step: the vault session goes into %PDMP% (or the given variable).</summary>
    Public Function Login(vault As String, Optional user As String = "anna", Optional epdm As String = "PDMP") As XElement
        Return Act("clsEPDM_IDFromFilename", "Vaultname", vault, "Username", user, "Password", "geheim", "EPDM", epdm, "RootFolderPath", "%ROOT%")
    End Function

    ''' <summary>A local file with the given text, to be added to a vault.</summary>
    Public Function LocalFile(name As String, text As String) As String
        Dim f As String = Path.Combine(JobRun.TempDir(), name)
        File.WriteAllText(f, text)
        Return f
    End Function

End Module
