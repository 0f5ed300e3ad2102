' Pairs an input format with an optional alternative input format, both held as object references
' marked IgnoreSave. Read-only Guid and Name properties expose each side as a string and give ""
' when that side is Nothing, so callers need no null check.
Imports System.ComponentModel

Public Class InputInputFormat

	<IgnoreSave()>
	Public Property InputFormat() As InputFormat

	<IgnoreSave()>
	Public Property AlternativeInputFormat() As InputFormat

	Public Sub New()
		InputFormat = Nothing
		AlternativeInputFormat = Nothing
	End Sub

	''' <summary>
	''' Hidden from the property grid, unlike the two Name properties below, which carry no
	''' Browsable attribute.
	''' </summary>
	<Browsable(False)>
	Public ReadOnly Property InputFormatGuid() As String
		Get
			If InputFormat IsNot Nothing Then
				Return InputFormat.Guid
			End If
			Return ""
		End Get
	End Property

	<Browsable(False)>
	Public ReadOnly Property AlternativeInputFormatGuid() As String
		Get
			If AlternativeInputFormat IsNot Nothing Then
				Return AlternativeInputFormat.Guid
			End If
			Return ""
		End Get
	End Property

	Public ReadOnly Property InputFormatName() As String
        Get
            If InputFormat IsNot Nothing Then
                Return InputFormat.Name
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property AlternativeInputFormatName() As String
        Get
            If AlternativeInputFormat IsNot Nothing Then
                Return AlternativeInputFormat.Name
            End If
            Return ""
        End Get
    End Property
End Class
