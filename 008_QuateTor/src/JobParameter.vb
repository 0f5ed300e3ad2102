Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports QuateTor.Interfaces
Namespace QuateTor
''' <summary>
''' Holds a job file, a trigger and a list of parameter objects, and turns the whole instance into
''' tagged text and back. The Base64 getter binary-serializes the instance and wraps the Base64 text
''' in &lt;JobParameter&gt; tags, while the setter and the string constructor reverse this. During
''' decoding an assembly-resolve handler lets types be loaded by simple assembly name.
''' </summary>
<Serializable> _
<Browsable(False)> _
Public Class JobParameter
    Property JobFile As String = ""
    Property Trigger As String = ""
    Property Parameter As List(Of Object) = Nothing

    Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing parameter list becomes an empty list here, whereas the parameterless constructor
    ''' leaves Parameter as Nothing.
    ''' </summary>
    Friend Sub New(jobfile As String, trigger As String, parameter As List(Of Object))

        Me.JobFile = jobfile
        Me.Trigger = trigger
        If parameter Is Nothing Then
            Me.Parameter = New List(Of Object)
        Else
            Me.Parameter = parameter
        End If
    End Sub

    Public Property Base64 As String
        Get
            Using ms As New MemoryStream
                Dim formatter As New BinaryFormatter
                ' Any serialization failure, such as a parameter object whose type is not
                ' serializable, returns an empty string instead of throwing.
                Try
                    formatter.Serialize(ms, Me)
                    Dim bytes() As Byte = ms.ToArray()
                    Dim encoded As String = Convert.ToBase64String(bytes)
                    Return "<JobParameter>" & encoded & "</JobParameter>"
                Catch ex As Exception
                    Return ""
                End Try
            End Using
        End Get
        Set(ByVal value As String)
            ' The fields are reset before the tag check. Text without both tags therefore leaves
            ' an empty instance, and a decoding error propagates with the instance already
            ' emptied.
            Me.JobFile = ""
            Me.Trigger = ""
            Me.Parameter = New List(Of Object)
            If value.StartsWith("<JobParameter>") AndAlso value.EndsWith("</JobParameter>") Then
                Try
                    ' Cuts off the 14-character opening tag and the 15-character closing tag, so a
                    ' 33-character value leaves a 4-character Base64 payload.
                    Dim val As String = value.Substring("<JobParameter>".Length, value.Length - "<JobParameter>".Length - "</JobParameter>".Length)
                    Using ms As New MemoryStream(Convert.FromBase64String(val))
                        ms.Position = 0
                        Dim formatter As New BinaryFormatter
                        Dim jp As QuateTor.JobParameter = Nothing
                        ' The handler is attached only around Deserialize and is removed in
                        ' Finally, even when deserialization throws.
                        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
                        Try
                            jp = DirectCast(formatter.Deserialize(ms), QuateTor.JobParameter)
                            Me.JobFile = jp.JobFile
                            Me.Trigger = jp.Trigger
                            Me.Parameter.AddRange(jp.Parameter)
                        Catch ex As Exception
                            Throw
                        Finally
                            RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
                        End Try
                    End Using
                Catch ex As Exception
                    Throw
                End Try
            End If
        End Set
    End Property

    Friend Sub New(base64 As String)
        Me.Base64 = base64
    End Sub

    Private Function OnAssemblyResolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly
        Dim loadAssembly As Reflection.Assembly = Nothing
        Dim assemblyName As New Reflection.AssemblyName(args.Name)
        If assemblyName.Name <> args.Name Then
            Dim domain As AppDomain = DirectCast(sender, AppDomain)
            loadAssembly = domain.Load(assemblyName.Name)
        End If
        Return loadAssembly
    End Function

End Class
End Namespace
