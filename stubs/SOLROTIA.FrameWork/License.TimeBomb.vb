' Stand-in for the maker framework's licence trial (SOLROTIA.FrameWork.Common.License.TimeBomb and the
' licence's ApplicationId). The stand-in grants no trial: Init keeps the codes it is given, Ok is always
' False and no days are left, whatever the codes or the date.
Namespace SOLROTIA.FrameWork.Common

    Partial Public Class License

        Private _applicationId As String

        ''' <summary>The product the key is checked for (the name given to the constructor until changed).</summary>
        Public Property ApplicationId As String
            Get
                Return If(_applicationId, _name)
            End Get
            Set(value As String)
                _applicationId = value
            End Set
        End Property

        Public ReadOnly Property TimeBomb As New LicenseTimeBomb()

        Public Class LicenseTimeBomb

            Private _codes As String() = {"", ""}

            Public Sub Init(code1 As String, code2 As String, days As Integer)
                _codes = {If(code1, ""), If(code2, "")}
            End Sub

            ''' <summary>The trial never runs with the stand-in.</summary>
            Public Function Ok() As Boolean
                Return False
            End Function

            ''' <summary>The stored trial code n (1 or 2), as given to Init.</summary>
            Public ReadOnly Property Key(n As Integer) As String
                Get
                    Return _codes(n - 1)
                End Get
            End Property

            Public Function DaysLeft() As Integer
                Return 0
            End Function

        End Class

    End Class

End Namespace
