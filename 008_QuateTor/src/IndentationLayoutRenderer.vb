Imports System.Text
Imports NLog
Imports NLog.Config
Imports NLog.LayoutRenderers

Namespace QuateTor

''' <summary>
''' Writes indentation for NLog layouts. The number in a log event's first parameter sets how many
''' copies of IndentationPadding are appended, and LogHelper passes its Indent as that parameter.
''' </summary>
<LayoutRenderer("IndentationLayout")>
Public NotInheritable Class IndentationLayoutRenderer
    Inherits LayoutRenderer

    Private _ignore As UInteger = 12
    Private _ipadding As String = "    "

    Public Property Ignore() As UInteger
        Get
            Return _ignore
        End Get
        Set(ByVal value As UInteger)
            _ignore = value
        End Set
    End Property

    Public Property IndentationPadding() As String
        Get
            Return _ipadding
        End Get
        Set(ByVal value As String)
            _ipadding = value
        End Set
    End Property

    Protected Overrides Sub Append(ByVal builder As StringBuilder, ByVal ev As LogEventInfo)
        Dim levels As Integer = 0

        ' A missing or non-numeric first parameter leaves levels at 0.
        If ev.Parameters IsNot Nothing AndAlso ev.Parameters.Count > 0 AndAlso IsNumeric(ev.Parameters(0)) Then
            levels = CInt(Val(ev.Parameters(0)))
        End If

        ' Runs levels+1 times: the parameter "2" gives three paddings, 0 gives one, and a negative
        ' number gives none.
        For i As Integer = 0 To levels
            builder.Append(_ipadding)
        Next
    End Sub
End Class
End Namespace
