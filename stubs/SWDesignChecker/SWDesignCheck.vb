' Stand-in for the CAD host's design-check add-in (a host add-in, loaded by the host under its ProgId
' SWDesignChecker.SWDesignCheck.<year of the host>). The add-in is not rebuilt: it checks the active
' document against a standard file of the stand-in's own form,
'   <Standard><Property Name="Material" Severity="High" Value="Steel"/></Standard>
' (each named custom property must be set, in the file or its active configuration), writes a report
' <document>.xml into the report folder and answers the add-in's result codes (0 = done).
Imports System.IO
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished

Namespace SWDesignChecker

    <Guid("6C1F5E2A-3B7D-4E0A-9C55-2D8B1A4F7E31"), ProgId("SWDesignChecker.SWDesignCheck.2024"), ComVisible(True)>
    Public Class SWDesignCheck
        Implements ISwAddin

        Private Shared ReadOnly Severities As String() = {"Critical", "High", "Medium", "Low"}
        Private _swApp As SldWorks

        Public Function ConnectToSW(ThisSW As Object, Cookie As Integer) As Boolean Implements ISwAddin.ConnectToSW
            _swApp = TryCast(ThisSW, SldWorks)
            Return _swApp IsNot Nothing
        End Function

        Public Function DisconnectFromSW() As Boolean Implements ISwAddin.DisconnectFromSW
            _swApp = Nothing
            Return True
        End Function

        ''' <summary>Checks the active document. errorText: the failed checks per severity, "critical@high@medium@low";
        ''' with autoCorrect first those found, then those left after the corrections (properties the standard gives a value).</summary>
        Public Function RunDesignCheck5(standardFile As String, reportFolder As String, alwaysOverwrite As Boolean, silent As Boolean,
                                        autoCorrect As Boolean, richTextReport As Integer, ByRef errorText As String) As Integer
            errorText = ""
            Dim doc = TryCast(_swApp?.ActiveDoc, ModelDoc2)
            If doc Is Nothing Then Return 3
            If Not File.Exists(standardFile) Then Return 4
            Dim checks As XElement()
            Try
                checks = XElement.Load(standardFile).Elements("Property").ToArray()
            Catch ex As Exception
                Return 6
            End Try
            Dim report = Path.Combine(reportFolder, Path.GetFileNameWithoutExtension(doc.GetPathName()) & ".xml")
            Try
                Directory.CreateDirectory(reportFolder)
            Catch ex As Exception
                Return 2
            End Try
            If File.Exists(report) AndAlso Not alwaysOverwrite Then Return 1

            Dim failed = checks.Where(Function(c) Not IsSet(doc, c.@Name)).ToArray()
            Dim found = Count(failed)
            If autoCorrect Then
                For Each c In failed.Where(Function(x) x.@Value IsNot Nothing)
                    doc.Extension.CustomPropertyManager("").Add2(c.@Name, 30, c.@Value)
                Next
                failed = checks.Where(Function(c) Not IsSet(doc, c.@Name)).ToArray()
                found &= "@" & Count(failed)
            End If
            errorText = found
            Call <DesignCheck Document=<%= doc.GetPathName() %> Standard=<%= standardFile %>>
                     <%= failed.Select(Function(c) <Failed Property=<%= c.@Name %> Severity=<%= c.@Severity %>/>) %>
                 </DesignCheck>.Save(report)
            Return 0
        End Function

        Private Shared Function Count(failed As XElement()) As String
            Return String.Join("@", Severities.Select(Function(s) failed.Count(Function(c) String.Equals(c.@Severity, s, StringComparison.OrdinalIgnoreCase))))
        End Function

        Private Shared Function IsSet(doc As ModelDoc2, name As String) As Boolean
            Dim config = TryCast(doc.GetActiveConfiguration(), Configuration)
            For Each manager In {doc.Extension.CustomPropertyManager(""), If(config Is Nothing, Nothing, doc.Extension.CustomPropertyManager(config.Name))}
                Dim value As String = "", resolved As String = ""
                If manager IsNot Nothing AndAlso manager.Get4(name, False, value, resolved) AndAlso value <> "" Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
