' Stand-in for the maker framework's licence (SOLROTIA.FrameWork.Common.License), the members the
' job editor calls: serial, registration. Registration asks for a key and checks it with
' CheckLicenseKey, which finds no key valid, so it never succeeds.
Imports System.Windows.Forms

Namespace SOLROTIA.FrameWork.Common

    Partial Public Class License

        Private _sn As String

        ''' <param name="isPlugin">True for a plug-in's licence, False for a program's (kept, unused here).</param>
        Public Sub New(ByVal name As String, ByVal key1 As String, ByVal serialNumber As String, ByVal isPlugin As Boolean)
            Me.New(name, key1, serialNumber)
        End Sub

        ''' <summary>The serial number; registration would replace it with an accepted one.</summary>
        Public Property Sn As String
            Get
                Return If(_sn, If(_snGiven, _serialNumber))
            End Get
            Set(value As String)
                _snGiven = value
            End Set
        End Property

        ''' <summary>A serial set by the caller in place of the one given to the constructor.</summary>
        Private _snGiven As String

        ''' <summary>True when the licence rewrote the serial it was given; this one never does.</summary>
        Public ReadOnly Property SnUpdated As Boolean
            Get
                Return _sn IsNot Nothing
            End Get
        End Property

        ''' <summary>Asks for a key for this computer and keeps it when CheckLicenseKey accepts it; owner is what the
        ''' caller has (a window, a view model, an add-in, or Nothing): a window owns the message.</summary>
        Public Function Register(ByVal culture As Globalization.CultureInfo, ByVal owner As Object) As Boolean
            Dim key = Microsoft.VisualBasic.Interaction.InputBox(_name & Environment.NewLine & "Computer: " & _key1 & Environment.NewLine & Environment.NewLine & "Key:", "Register", _serialNumber)
            If String.IsNullOrEmpty(key) Then Return False
            If New License(_name, _key1, key).CheckLicenseKey() Then
                _sn = key
                Return True
            End If
            MessageBox.Show(TryCast(owner, IWin32Window), "The key is not valid for this computer.", "Register", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Function

    End Class

End Namespace
