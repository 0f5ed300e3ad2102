''' <summary>
''' Bundles the context handed to Action.Execute: the calling area's guids, related guid lists, the
''' connection kind and which area made the call.
''' </summary>
Public Class ActionInformation

    Property ClassAreaGuid As String = ""
    Property LinkAreaGuid As String = ""
    Property ClassAreaDpsGuids As List(Of String) = New List(Of String)
    Property ConnectedGuids As List(Of String) = New List(Of String)
    Public Enum CallingEnum
        ClassArea = 0
        LinkArea = 1
        ''' <summary>
        ''' NotSet and Connection are aliases with the same numbers as ClassArea and LinkArea, so
        ''' they cannot be told apart after assignment.
        ''' </summary>
        NotSet = ClassArea
        Connection = LinkArea
    End Enum
    ''' <summary>The same list under the name other ViewBox versions use.</summary>
    ReadOnly Property ClassAreaSolrotiaGuids As List(Of String)
        Get
            Return ClassAreaDpsGuids
        End Get
    End Property
    Property Connection As ConnectionEnum = ConnectionEnum.Equal
    Property Calling As CallingEnum = CallingEnum.ClassArea

End Class
