' Holds the description of one parameter: identity, name, alias, export order, control type,
' default value and target cell, with defaults set in the constructor. Required applies only to
' text box, path and combo box controls, and Cell is always held in upper case.
Imports System.ComponentModel

Public Class Parameter
    ''' <summary>
    ''' Alias names share values: Standard and Label_is_filled_with_Textboxvalue are 0 like Label,
    ''' PathBox is 3 like Path, and nJobName is 4 like JobName. A comparison therefore cannot tell
    ''' an alias from its base name.
    ''' </summary>
    Public Enum ControlTypeEnum
        Label = 0
        Standard = Label
        Label_is_filled_with_Textboxvalue = Label
        TextBox = 1
        ComboBox = 2

        Path = 3
        PathBox = Path

        JobName = 4
        nJobName = JobName
        MultipleRows = 5
    End Enum

#Region "create"
    Public Sub New()
        ' NewGuid.ToString gives the bare hyphenated form, so braces are added around it.
        Guid = "{" & System.Guid.NewGuid.ToString & "}"
        Name = ""
        [Alias] = ""
        ExportOrder = 0
        ControlType = ControlTypeEnum.Label
        ControlTypeAddition = ""
        DefaultValue = ""
        CellAutosize = False
    End Sub
#End Region

#Region "Properties"
    Public Property Guid As String
    Public Property Name As String

    Public Property [Alias] As String
    Public Property ExportOrder As Integer

    Public Property ControlType As ControlTypeEnum
    Public Property ControlTypeAddition As String '     This ist used to differnciate i.e. path control with a job path control

    Public Property DefaultValue As String 'default value for an new experiement


    Private _required As Boolean = False
    ''' <summary>
    ''' For any other control type the getter returns False and the setter ignores the value. Order
    ''' matters: on a new Parameter (Label), setting Required to True and then ControlType to
    ''' TextBox still reads False.
    ''' </summary>
    Public Property Required As Boolean
        Get
            Select Case ControlType
                Case ControlTypeEnum.TextBox, ControlTypeEnum.Path, ControlTypeEnum.ComboBox
                    Return _required
            End Select
            Return False
        End Get
        Set(value As Boolean)
            Select Case ControlType
                Case ControlTypeEnum.TextBox, ControlTypeEnum.Path, ControlTypeEnum.ComboBox
                    _required = value
            End Select
        End Set
    End Property

    Private _cell As String = ""
    ''' <summary>
    ''' Nothing is stored as "", and other values are upper-cased on both write and read, so "b3"
    ''' becomes "B3".
    ''' </summary>
    Public Property Cell As String
        Get
            Return _cell.ToUpper
        End Get
        Set(value As String)
            If value Is Nothing Then
                _cell = ""
            Else
                _cell = value.ToUpper
            End If
        End Set
    End Property

    Public Property CellAutosize As Boolean

#End Region

End Class
