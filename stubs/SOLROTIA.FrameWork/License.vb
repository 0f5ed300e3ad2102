' Stand-in for the maker framework's licence check (SOLROTIA.FrameWork.Common.License).
' It finds no key valid: it never grants a licence or a trial, whatever key, date or setting.
Namespace SOLROTIA.FrameWork.Common

    Public Class License

        Private ReadOnly _name As String
        Private ReadOnly _key1 As String
        Private ReadOnly _serialNumber As String

        Public Sub New(ByVal name As String, ByVal key1 As String, ByVal serialNumber As String)
            _name = name
            _key1 = key1
            _serialNumber = serialNumber
        End Sub

        ''' <summary>The stand-in has no key algorithm: every key is refused.</summary>
        Public Function CheckLicenseKey() As Boolean
            Return False
        End Function

        ''' <summary>A machine code built from this computer's name (and the domain when asked).</summary>
        Public Shared Function GetKey1ForComputer(ByVal withDomain As Boolean) As String
            Dim source As String = Environment.MachineName & If(withDomain, "@" & Environment.UserDomainName, "")
            Using md5 = Security.Cryptography.MD5.Create()
                Dim hash = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(source.ToUpperInvariant()))
                Return BitConverter.ToString(hash, 0, 8).Replace("-", "")
            End Using
        End Function

    End Class

End Namespace
