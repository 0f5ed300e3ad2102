' Pairs an input format with an output format, both held as object references marked IgnoreSave
' and both Nothing after construction. Read-only Guid and Name properties expose each side as a
' string and give "" when that side is Nothing.
Imports System.ComponentModel

Public Class InputOutputFormat

	<IgnoreSave()>
	Public Property InputFormat() As InputFormat

	<IgnoreSave()>
	Public Property OutputFormat() As OutputFormat

	Public Sub New()
		InputFormat = Nothing
		OutputFormat = Nothing
	End Sub

	''' <summary>
	''' Both Guid properties are hidden from the property grid, while the Name properties below stay
	''' visible.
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
    Public ReadOnly Property OutputFormatGuid() As String
        Get
            If OutputFormat IsNot Nothing Then
                Return OutputFormat.Guid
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

    Public ReadOnly Property OutputFormatName() As String
        Get
            If OutputFormat IsNot Nothing Then
                Return OutputFormat.Name
            End If
            Return ""
        End Get
    End Property
End Class
