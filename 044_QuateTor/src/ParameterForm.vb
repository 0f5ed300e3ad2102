Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Friend Class ParameterForm
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = My.Resources.Language.ParameterForm_Title
        lblParameter.Text = My.Resources.Language.ParameterForm_lblParameter
        lblTrigger.Text = My.Resources.Language.ParameterForm_lblTrigger
        cmdCancel.Text = My.Resources.Language.ParameterForm_cmdCancel
        cmdRun.Text = My.Resources.Language.ParameterForm_cmdRun

    End Sub

    Public Property Trigger As String
        Get
            Return txtTrigger.Text
        End Get
        Set(value As String)
            txtTrigger.Text = value
        End Set
    End Property


    Dim _parameter As Generic.List(Of Object) = Nothing
    Public Property Parameter As Generic.List(Of Object)
        Get
            Return _parameter
        End Get
        Set(value As Generic.List(Of Object))
            ' A Nothing list leaves the tree without data.
            If value Is Nothing Then
                Me._parameter = Nothing
            Else
                Me._parameter = CloneParameter(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Round-trips the list through BinaryFormatter to get a deep copy, so edits in the tree never
    ''' reach the caller's objects. Any failure, such as an element type not marked serializable,
    ''' is thrown on to the caller.
    ''' </summary>
    Private Function CloneParameter(para As Generic.List(Of Object)) As Generic.List(Of Object)
        Dim ret As New Generic.List(Of Object)
        Using ms As New IO.MemoryStream()
            Dim bformatter As BinaryFormatter = New BinaryFormatter()
            Try
                bformatter.Serialize(ms, para)
                ' Serialize leaves the position at the end; without rewinding, Deserialize would
                ' fail.
                ms.Seek(0, SeekOrigin.Begin)
                ret = DirectCast(bformatter.Deserialize(ms), Generic.List(Of Object))
                ms.Close()
            Catch ex As Exception
                Throw
            End Try
        End Using
        Return ret
    End Function
    Private Sub cmdRun_Click(sender As System.Object, e As System.EventArgs) Handles cmdRun.Click
        ParameterTree1.EndEdit()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ParameterForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Binding errors are swallowed so the dialog still opens.
        Try
            ParameterTree1.DataSource = Me.Parameter
        Catch ex As Exception

        End Try
        Me.ParameterTree1.Refresh()
    End Sub
End Class
