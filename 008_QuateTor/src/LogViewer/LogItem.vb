Namespace QuateTor.LogViewer
    ''' <summary>
    ''' Holds one row of the log viewer. Setting a Message that ends in "#" and digits splits the
    ''' number off into Row, so "Step done#12" stores "Step done" with Row 12.
    ''' </summary>
    Public Class LogItem

        Private _message As String

        Property Message As String
            Get
                Return _message
            End Get
            Set(value As String)
                If System.Text.RegularExpressions.Regex.Match(value, "^.*#[0-9]+$").Success Then
                    ' LastIndexOf takes the final "#", so "a#b#3" keeps "a#b" with Row 3; digits
                    ' beyond the Integer range make CInt throw.
                    Me.Row = CInt(value.Substring(value.LastIndexOf("#") + 1))
                    _message = value.Substring(0, value.LastIndexOf("#"))
                Else
                    _message = value
                End If
            End Set
        End Property

        Public Property Timestamp As String

        Public Property Level As String

        Public Property Exception As String

        Public Property Color As System.Windows.Media.Brush
        Public Property ToolTip As String
        Public Property ToolTipDuration As Integer = Integer.MaxValue

        Public Property Row As Integer? = Nothing
        Public Property No As Integer? = Nothing

        Public Property TextWrapping As System.Windows.TextWrapping = System.Windows.TextWrapping.NoWrap
        Public Property TextMaxHeight As Double = 16
        Public Property ListViewItemMaxHeight As Double = 40

    End Class
End Namespace
