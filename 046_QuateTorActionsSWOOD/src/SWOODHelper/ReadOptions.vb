' Loads the helper XML, checks that its root is DPS with exactly one Optionen child, and reads it
' into an OptionsModel. The model's database settings become a connection dictionary stored in the
' variable SWOODHelper_Datenquelle. Every other readable, writable, non-indexed model property is
' set as a variable named SWOODHelper_ plus the property name, with enums stored as their integer
' value.
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports System.ComponentModel
Imports System.Xml
Imports QuateTor.Actions.SWOOD.Options
Imports QuateTor.Actions.SWOOD.My.Resources
Imports QuateTor.Actions.SWOOD.My.Resources.Language

Namespace SWOODHelper
<Action("{D56C0E61-2536-423B-AC60-43D0171834C1}", Name:="ReadOptions", Title:="ReadOptions_Title", Description:="ReadOptions_Description", Category:="Global_Category_Swood2", Position:=8, AllowSubAction:=False, UseTimeout:=False)>
    Public Class ReadOptions
        Implements IAction

        Private _SwoodHelperXmlFile As String = "SWOODHelper.xml"
        ''' <summary>
        ''' Variables in this path are resolved and the result completed by context.PathCompletion
        ''' before loading.
        ''' </summary>
        <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position01)>
        <DisplayName(NameOf(Global_SwoodHelperXml_DisplayName))>
        <Description(NameOf(Global_SwoodHelperXml_Description))>
        <PropertyOrder(1)>
        <Variable(False)>
        <File(FileAttribute.FileDialog.OpenFileDialog, NameOf(Global_XmlControlFile_DialogTitle), NameOf(Global_XmlControlFile_DialogFilter))>
        <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.XML, SyntaxEditorAttribute.IoType.xInput, False, NameOf(Global_SwoodHelperXml_DisplayName), NameOf(Global_SwoodHelperXml_DialogTitle), NameOf(Global_SwoodHelperXml_DialogFilter))>
        <RequiredAttribute()>
        Public Property SwoodHelperXmlFile As String
            Get
                Return _SwoodHelperXmlFile
            End Get
            Set(value As String)
                _SwoodHelperXmlFile = value
            End Set
        End Property

        Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
            'XML-Pfad aus dem Context lesen
            Dim filename As String = context.PathCompletion(context.Variable.Resolve(SwoodHelperXmlFile))

            'XML-Pfad leer
            If String.IsNullOrEmpty(SwoodHelperXmlFile) Then
                Throw New ApplicationException(Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
            End If

            'Es wurde keine XML-Datei in der Variable angegeben
            If String.IsNullOrEmpty(filename) Then
                Throw New ApplicationException(String.Format(Language.SwoodXmlImport_Msg_NoXmlFileInVariable, SwoodHelperXmlFile))
            End If

            Dim xdoc As XmlDocument = New XmlDocument()
            ' With no resolver, Load does not fetch external DTDs or entities that the file refers
            ' to.
            xdoc.XmlResolver = Nothing
            xdoc.Load(filename)
            ' An XPath on the document matches only a root element named exactly DPS, the root
            ' OptionsModel reads. Names are case-sensitive.
            Dim nodeSolrotia As XmlElement = xdoc.SelectSingleNode("DPS")
            If nodeSolrotia Is Nothing Then
                Throw New ApplicationException($"XML hat das falsche Format: Der oberste Knoten heißt nicht DPS")
            Else
                ' The relative name counts only direct Optionen children of DPS; zero or more than
                ' one throws, and exactly one passes.
                Dim anz As Integer = nodeSolrotia.SelectNodes("Optionen").Count
                Select Case anz
                    Case 0
                        Throw New ApplicationException($"XML hat das falsche Format: Die XML hat unter dem Knoten DPS kein Knoten 'Optionen'")
                    Case Is > 1
                        Throw New ApplicationException($"XML hat das falsche Format: Die XML hat unter dem Knoten DPS mehr als einen Knoten 'Optionen'")
                End Select
            End If

            Dim model As OptionsModel = New OptionsModel
            ' Read gets the whole document; the checks above only ensure the DPS/Optionen shape it
            ' receives.
            model.Read(xdoc)

            ' Datenbank auslesen
            Dim dc As Dictionary(Of String, Object) = New Dictionary(Of String, Object) From {
                                                {"Connector", 1},
                                                {"Server", model.DatabaseServer},
                                                {"Database", model.DatabaseDatabase}, ' Database name
                                                {"IntegratedSecurity", model.DatabaseWindowsAuthentication},
                                                {"User", model.DatabaseUser},
                                                {"Password", model.GetDatabasePassword}
                                               }
            ' The dictionary carries the connection fields, including the password from
            ' GetDatabasePassword, under a fixed variable name.
            context.Variable.Set("SWOODHelper_Datenquelle", dc)

            For Each prop1 As System.Reflection.PropertyInfo In model.GetType.GetProperties
                If prop1.CanRead AndAlso prop1.CanWrite AndAlso prop1.GetIndexParameters.Length = 0 Then
                    Try
                        ' Properties whose names start with Database are skipped, so the
                        ' connection data is set only inside SWOODHelper_Datenquelle.
                        If Not prop1.Name.StartsWith("Database") Then
                            Dim value As Object = prop1.GetValue(model, Nothing)
                            ' A property whose value is Nothing throws here, and the empty Catch
                            ' skips it, so no variable is set for it; any other failure while
                            ' reading or setting skips the property the same way.
                            Dim t = value.ToString
                            ' BaseType is Enum only for enum types, which are stored as integers,
                            ' so a member with value 2 is stored as 2; a Nullable enum has
                            ' BaseType ValueType and takes the Else branch.
                            If prop1.PropertyType.BaseType Is GetType([Enum]) Then
                                context.Variable.Set($"SWOODHelper_{prop1.Name}", CInt(value))
                            Else
                                context.Variable.Set($"SWOODHelper_{prop1.Name}", value)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

        End Sub

    End Class
End Namespace
