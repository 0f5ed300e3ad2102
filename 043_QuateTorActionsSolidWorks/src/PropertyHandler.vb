' Reads, writes, renames and deletes custom properties of a SOLIDWORKS document through its
' CustomPropertyManager, behind the IPropertyEditor interface. Each public operation first calls
' GetConfigurationManager, which opens or picks the document named in the CustomProperty and
' stores the matching manager in a shared field. CustomPropertyExists and the operation itself
' then work on that field. Property names are matched ignoring case. A missing property, document
' or configuration ends in an ApplicationException with a localized message.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public NotInheritable Class SwxPropertyEditor
    Implements IPropertyEditor

    Private ReadOnly _solidWorks As SldWorks

    ''' <summary>
    ''' Holds the manager from the most recent GetConfigurationManager call, and every other member
    ''' reads it, so it has to be set before CustomPropertyExists runs.
    ''' </summary>
    Private _customPropertyMan As CustomPropertyManager = Nothing

    Public Sub New(solidWorks As SldWorks)
        Me._solidWorks = solidWorks
    End Sub

    ''' <summary>
    ''' Updates the value when a property of that name exists and adds it otherwise.
    ''' propertyData.Type only takes effect when the property is added, since Set is given no type.
    ''' </summary>
    Public Sub WriteProperty(propertyData As CustomProperty) Implements IPropertyEditor.WriteProperty
        GetConfigurationManager(propertyData)

        If CustomPropertyExists(propertyData) Then
            _customPropertyMan.[Set](propertyData.Name, propertyData.Value)
        Else
            _customPropertyMan.Add2(propertyData.Name, propertyData.Type, propertyData.Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns the raw first output of Get4. ReadEvaluatedProperty makes the same call and returns
    ''' the second, resolved output instead.
    ''' </summary>
    Public Function ReadProperty(propertyData As CustomProperty) As String Implements IPropertyEditor.ReadProperty
        GetConfigurationManager(propertyData)

        Dim myValue As String = ""

        Dim resolvedValue As String = ""

        If CustomPropertyExists(propertyData) Then
            _customPropertyMan.Get4(propertyData.Name, False, myValue, resolvedValue)
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
        End If

        Return myValue
    End Function

    Public Function ReadEvaluatedProperty(propertyData As CustomProperty) As String Implements IPropertyEditor.ReadEvaluatedProperty
        GetConfigurationManager(propertyData)

        Dim myValue As String = String.Empty

        Dim resolvedValue As String = String.Empty

        If CustomPropertyExists(propertyData) Then
            _customPropertyMan.Get4(propertyData.Name, False, myValue, resolvedValue)
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
        End If

        Return resolvedValue
    End Function

    ''' <summary>
    ''' Renames by copying: the current raw value and stored type are added under NewName, and the
    ''' old entry is deleted only when that add does not return zero, so a failed add leaves the
    ''' original in place.
    ''' </summary>
    Public Sub RenameProperty(propertyData As CustomProperty) Implements IPropertyEditor.RenameProperty
        GetConfigurationManager(propertyData)

        If CustomPropertyExists(propertyData) Then
            Dim myValue As String = ""
            Dim resolvedValue As String = ""
            _customPropertyMan.Get4(propertyData.Name, False, myValue, resolvedValue)

            Dim propnames As String() = Nothing
            Dim propvals As Object() = Nothing
            Dim proptype As swCustomInfoType_e() = Nothing

            _customPropertyMan.GetAll(propnames, proptype, propvals)

            ' This search ignores case like CustomPropertyExists, so after the existence check the
            ' index points at the entry being renamed and picks its type from the parallel
            ' proptype array.
            Dim itemNo As Integer = Array.FindIndex(propnames, Function(n) String.Equals(n, propertyData.Name, StringComparison.OrdinalIgnoreCase))

            If _customPropertyMan.Add2(propertyData.NewName, proptype(itemNo), myValue) = CInt(False) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyCouldNotBeWritten, propertyData.NewName))
            Else
                _customPropertyMan.Delete(propertyData.Name)
            End If
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
        End If
    End Sub

    Public Sub DeleteProperty(propertyData As CustomProperty) Implements IPropertyEditor.DeleteProperty
        GetConfigurationManager(propertyData)

        If CustomPropertyExists(propertyData) Then
            _customPropertyMan.Delete(propertyData.Name)
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
        End If
    End Sub

    ''' <summary>
    ''' Resolves the target document and stores its property manager in _customPropertyMan. Parts
    ''' and assemblies use the manager for propertyData.Configuration and throw when it is Nothing.
    ''' Drawings ignore the configuration, although the error text still names it. Any other
    ''' document type leaves the field as the previous call set it.
    ''' </summary>
    Private Sub GetConfigurationManager(propertyData As CustomProperty)
        ' Silent suppresses dialogs during the open. A document not saved yet has no path to
        ' open and is taken from ActiveDoc.
        Dim docSpec As DocumentSpecification = _solidWorks.GetOpenDocSpec(propertyData.FilePath)
        docSpec.[Silent] = True
        Dim swDoc As ModelDoc2 = If(String.IsNullOrEmpty(propertyData.FilePath), _solidWorks.ActiveDoc, _solidWorks.OpenDoc7(docSpec))

        If swDoc IsNot Nothing Then
            Dim documentType As swDocumentTypes_e = swDoc.GetType

            Select Case documentType

                Case swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY
                    _customPropertyMan = swDoc.Extension.CustomPropertyManager(propertyData.Configuration)

                    If _customPropertyMan Is Nothing Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_ConfigurationDoesntExist, propertyData.Configuration))
                    End If

                Case swDocumentTypes_e.swDocDRAWING
                    _customPropertyMan = swDoc.Extension.CustomPropertyManager("")

                    If _customPropertyMan Is Nothing Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_ConfigurationDoesntExist, propertyData.Configuration))
                    End If
            End Select
        Else
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocOpenToReadProperties)
        End If
    End Sub

    ''' <summary>
    ''' Compares the name with GetNames ignoring case, so "Material" matches an existing "MATERIAL".
    ''' A document whose GetNames gives Nothing returns False.
    ''' </summary>
    Private Function CustomPropertyExists(propertyData As CustomProperty) As Boolean
        Dim exists = False

        Dim customPropertyNames As String() = _customPropertyMan.GetNames

        If customPropertyNames IsNot Nothing AndAlso customPropertyNames.Contains(propertyData.Name, StringComparer.OrdinalIgnoreCase) Then exists = True

        Return exists
    End Function
End Class

''' <summary>
''' Contract for the property actions: each member takes a CustomProperty that carries the path,
''' configuration, name, value and type.
''' </summary>
Public Interface IPropertyEditor
    Sub WriteProperty(propertyData As CustomProperty)

    Function ReadProperty(propertyData As CustomProperty) As String

    Function ReadEvaluatedProperty(propertyData As CustomProperty) As String

    Sub RenameProperty(propertyData As CustomProperty)

    Sub DeleteProperty(propertyData As CustomProperty)
End Interface
