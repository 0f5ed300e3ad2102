' Dialog that shows a trigger text and a parameter list for viewing or editing. The constructor
' fills the labels from language resources and applies the editable flag to both the tree and the
' trigger box. It then stores a copy of the list through Parameter, and on Load the tree is bound
' to that copy rather than to the caller's list. OK closes the dialog with DialogResult.OK, and
' the caller then reads Trigger and Parameter.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Friend Class ParameterForm

  Private _parameter As List(Of Object) = Nothing

#Region "Lebenszyklusmethoden"
  Public Sub New(ByVal title As String, ByVal editable As Boolean, ByVal trigger As String, ByVal para As List(Of Object))
    InitializeComponent()
    Me.lblParameter.Text = My.Resources.Language.ParameterForm_lblParameter
    Me.lblTrigger.Text = My.Resources.Language.ParameterForm_lblTrigger
    Me.cmdOk.Text = My.Resources.Language.ParameterForm_cmdOk
    Me.ParameterTree1.Editable = editable
    Me.txtTrigger.ReadOnly = Not editable
    Me.Trigger = trigger
    Me.Parameter = para
    Me.Text = title
  End Sub

#Region "Trigger"
  Public Property Trigger As String
    Get
      Return Me.txtTrigger.Text
    End Get
    Set(ByVal value As String)
      Me.txtTrigger.Text = value
    End Set
  End Property

#End Region

#Region "Parameter"
  Public Property Parameter As List(Of Object)
    Get
      Return Me._parameter
    End Get
    Set(value As List(Of Object))
      If value Is Nothing Then
        Me._parameter = Nothing
      Else
        ' If the copy fails, for example because an element cannot be serialized, Parameter
        ' holds a shallow copy of the list instead.
        Me._parameter = Me.CloneParameter(value)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Deep copy made by a binary round trip through a memory stream; because the whole list is
  ''' serialized, every element must be serializable for this path to succeed.
  ''' </summary>
  Private Function CloneParameter(ByVal para As List(Of Object)) As List(Of Object)
    Dim retval As List(Of Object) = New List(Of Object)
    Using stream As New MemoryStream
      Dim formatter As New BinaryFormatter
      Try
        formatter.Serialize(stream, para) 'das Original wird serialisiert und retval ist die deserialisierte Kopie
        stream.Seek(0, SeekOrigin.Begin)
        retval = CType(formatter.Deserialize(stream), List(Of Object))
        stream.Close()
      Catch ex As Exception
        Return New List(Of Object)(para)
      End Try
    End Using
    Return retval
  End Function
#End Region

#End Region

  Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
    ' Ending the edit before closing commits a cell that is still being edited.
    Me.ParameterTree1.EndEdit()
    Me.DialogResult = DialogResult.OK
    Me.Close()
  End Sub

  Private Sub ParameterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Any exception from binding is swallowed, which leaves the tree without data; Refresh still
    ' redraws it.
    Try
      Me.ParameterTree1.DataSource = Me.Parameter
    Catch ex As Exception

    End Try
    Me.ParameterTree1.Refresh()

  End Sub

End Class
