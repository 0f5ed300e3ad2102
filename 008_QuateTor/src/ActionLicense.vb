' Holds the result of checking one action assembly's license: the license kind, whether the check
' passed, the serial read from settings and the license name. Its constructors are Friend, so only
' code in this assembly creates one, and the values are read-only afterwards.
Imports QuateTor.Interfaces

Namespace QuateTor
    Public Class ActionLicense
        Private _Type As LicenseEnum = LicenseEnum.LicenseUnknown
        Private _Ok As Boolean = True
        Private _Sn As String = ""
        Private _Name As String

        Friend Sub New(type As LicenseEnum, ok As Boolean, sn As String, name As String)
            _Type = type
            _Ok = ok
            _Sn = sn
            _Name = name
        End Sub

        ''' <summary>
        ''' Keeps the field defaults: unknown kind, Ok True, empty serial and a Nothing name.
        ''' </summary>
        Friend Sub New()
        End Sub

        Public ReadOnly Property Type As LicenseEnum
            Get
                Return _Type
            End Get
        End Property

        Public ReadOnly Property Ok As Boolean
            Get
                Return _Ok
            End Get
        End Property

        Public ReadOnly Property Sn As String
            Get
                Return _Sn
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _Name
            End Get
        End Property
    End Class
End Namespace
