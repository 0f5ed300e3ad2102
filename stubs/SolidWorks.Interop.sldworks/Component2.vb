' Stand-in for the CAD host's assembly component (SolidWorks.Interop.sldworks Component2):
' a <Component Name Path Suppression Configuration/> element of the assembly.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface Component2
        Property Name2 As String
        Function GetPathName() As String
        Property ReferencedConfiguration As String
        Function GetSuppression() As Integer
        Function SetSuppression2(State As Integer) As Integer
        Function IsSuppressed() As Boolean
        Function GetModelDoc2() As Object
        Function GetChildren() As Object
    End Interface

    Partial Public Class Component2Class
        Implements Component2

        Private ReadOnly _asm As AssemblyDocClass
        Private ReadOnly _xml As XElement

        Friend Sub New(asm As AssemblyDocClass, xml As XElement)
            _asm = asm
            _xml = xml
        End Sub

        Public Property Name2 As String Implements Component2.Name2
            Get
                Return _xml.Attribute("Name")?.Value
            End Get
            Set(value As String)
                _xml.SetAttributeValue("Name", value)
                _asm.Touch()
            End Set
        End Property

        Public Function GetPathName() As String Implements Component2.GetPathName
            Return If(_xml.Attribute("Path")?.Value, "")
        End Function

        Public Property ReferencedConfiguration As String Implements Component2.ReferencedConfiguration
            Get
                Return If(_xml.Attribute("Configuration")?.Value, "")
            End Get
            Set(value As String)
                _xml.SetAttributeValue("Configuration", value)
                _asm.Touch()
            End Set
        End Property

        Public Function GetSuppression() As Integer Implements Component2.GetSuppression
            Dim s = _xml.Attribute("Suppression")
            Return If(s Is Nothing, swComponentSuppressionState_e.swComponentFullyResolved, CInt(Val(s.Value)))
        End Function

        ''' <summary>0 when the state was set (the stand-in's states are 0 to 4).</summary>
        Public Function SetSuppression2(State As Integer) As Integer Implements Component2.SetSuppression2
            If State < 0 OrElse State > 4 Then Return 1
            _xml.SetAttributeValue("Suppression", State)
            _asm.Touch()
            Return 0
        End Function

        Public Function IsSuppressed() As Boolean Implements Component2.IsSuppressed
            Return GetSuppression() = swComponentSuppressionState_e.swComponentSuppressed
        End Function

        ''' <summary>The component's document when it is not suppressed and its file can be read.</summary>
        Public Function GetModelDoc2() As Object Implements Component2.GetModelDoc2
            If IsSuppressed() Then Return Nothing
            Dim path = GetPathName()
            Return If(_asm.App.Find(path), If(IO.File.Exists(path), ModelDoc2Class.Load(_asm.App, path), Nothing))
        End Function

        Public Function GetChildren() As Object Implements Component2.GetChildren
            Return _xml.Elements("Component").Select(Function(e) CObj(New Component2Class(_asm, e))).ToArray()
        End Function

    End Class

End Namespace
