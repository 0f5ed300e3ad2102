' Reads, writes, deletes and renames custom properties of SolidWorks part, assembly and drawing
' files through the SolidWorks Document Manager API. Each public operation first calls
' GetConfigurationManager. That method picks the document type from the extension, creates the
' application object on first use and opens the file. It also decides from the Configuration field
' whether the property lives on a configuration or on the document. The opened document and
' configuration manager sit in shared fields that the helpers read. Write, delete and rename save
' and close in Finally, while the two listing methods leave the document open until Clear.
Imports SolidWorks.Interop.swdocumentmgr
Imports SOLROTIA.FrameWork.Common

Public NotInheritable Class DocManPropertyEditor
  Implements IPropertyEditor

  ''' <summary>
  ''' Created once and reused by later calls, whereas _swDoc and _swCfgMgr are replaced by every
  ''' open and dropped by Clear.
  ''' </summary>
  Private _swDocMgr As SwDMApplication
  Private _swDoc As SwDMDocument17
  Private _swCfgMgr As SwDMConfigurationMgr
  ''' <summary>
  ''' Set on each successful open from whether Configuration is empty; every scope choice in the
  ''' helpers reads it.
  ''' </summary>
  Private _propertyIsConfigurationSpecific As Boolean
  Private _documentType As SwDmDocumentType


  ''' <summary>
  ''' Opens for writing, then either updates an existing value or adds the property with the
  ''' requested type in the chosen scope. A failed add closes the document and throws the
  ''' doesn't-exist message for the name.
  ''' </summary>
  Public Sub WriteProperty(ByVal propertyData As CustomProperty) Implements IPropertyEditor.WriteProperty
    GetConfigurationManager(propertyData, False)

    Try

      If _propertyIsConfigurationSpecific Then
        If CustomPropertyExists(propertyData) Then
          _swCfgMgr.GetConfigurationByName(propertyData.Configuration).SetCustomProperty(propertyData.Name, propertyData.Value)
        Else
          Try
            _swCfgMgr.GetConfigurationByName(propertyData.Configuration).AddCustomProperty(propertyData.Name, propertyData.Type, propertyData.Value)

          Catch ex As Exception
            _swDoc.CloseDoc()

            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
          End Try
        End If
      Else
        If CustomPropertyExists(propertyData) Then
          _swDoc.SetCustomProperty(propertyData.Name, propertyData.Value)
        Else
          Try
            _swDoc.AddCustomProperty(propertyData.Name, propertyData.Type, propertyData.Value)
          Catch ex As Exception
            _swDoc.CloseDoc()

            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
          End Try
        End If
      End If

      ' Save is reached only when the set or add did not throw. The close in Finally ignores
      ' errors because a handler may already have closed the document.
      _swDoc.Save()
    Catch ex2 As Exception
      Throw ex2
    Finally
      Try
        _swDoc.CloseDoc()
      Catch
        ' nop
      End Try
    End Try
  End Sub


  ''' <summary>
  ''' Opens read-only and returns the value from the configuration or the document; a missing
  ''' property closes the document and throws.
  ''' </summary>
  Public Function ReadProperty(ByVal propertyData As CustomProperty) As String Implements IPropertyEditor.ReadProperty
    Dim propertyValue As String = vbNullString
    Dim propertyResultTypeEnum As SwDmCustomInfoType
    GetConfigurationManager(propertyData, True)

    If _propertyIsConfigurationSpecific Then
      If CustomPropertyExists(propertyData) Then
        propertyValue = _swCfgMgr.GetConfigurationByName(propertyData.Configuration).GetCustomProperty(propertyData.Name, propertyResultTypeEnum)
      Else
        _swDoc.CloseDoc()

        Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
      End If
    Else
      If CustomPropertyExists(propertyData) Then
        propertyValue = _swDoc.GetCustomProperty2(propertyData.Name, propertyResultTypeEnum)
      Else
        _swDoc.CloseDoc()

        Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
      End If
    End If

    _swDoc.CloseDoc()

    Return propertyValue
  End Function

  ''' <summary>
  ''' Opens for writing, confirms the property exists (names match ignoring case), deletes it and
  ''' saves. A False result from the delete or a missing property closes the document and throws.
  ''' Finally closes again and ignores any error.
  ''' </summary>
  Public Sub DeleteProperty(ByVal propertyData As CustomProperty) Implements IPropertyEditor.DeleteProperty
    GetConfigurationManager(propertyData, False)
    Dim retval As Boolean

    Try


      If _propertyIsConfigurationSpecific Then
        If CustomPropertyExists(propertyData) Then
          retval = _swCfgMgr.GetConfigurationByName(propertyData.Configuration).DeleteCustomProperty(propertyData.Name)
          Select Case retval
            Case True
            ' NOP all is ok
            Case Else
              ' Fehler!
              _swDoc.CloseDoc()
              Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyCouldNotBeDeleted, propertyData.Name))
          End Select
        Else
          _swDoc.CloseDoc()
          Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
        End If
      Else
        If CustomPropertyExists(propertyData) Then
          retval = _swDoc.DeleteCustomProperty(propertyData.Name)
          Select Case retval
            Case True
            ' NOP all is ok
            Case Else
              ' Fehler!
              _swDoc.CloseDoc()
              Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyCouldNotBeDeleted, propertyData.Name))
          End Select

        Else
          _swDoc.CloseDoc()
          Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
        End If
      End If

      _swDoc.Save()
    Finally
      Try
        _swDoc.CloseDoc()
      Catch
        ' nop
      End Try
    End Try
  End Sub


  ''' <summary>
  ''' Adds the property under its new name with the old value and type, then deletes the old name and
  ''' saves. A failed add leaves the old property as it was.
  ''' </summary>
  Public Sub RenameProperty(ByVal propertyData As CustomProperty) Implements IPropertyEditor.RenameProperty
    GetConfigurationManager(propertyData, False)

    Try
      If Not CustomPropertyExists(propertyData) Then
        Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyDoesntExist, propertyData.Name))
      End If
      ' Typed as Object so that the late-bound Get/Add/DeleteCustomProperty calls reach either the
      ' configuration or the document with the same code.
      Dim owner As Object = If(_propertyIsConfigurationSpecific, _swCfgMgr.GetConfigurationByName(propertyData.Configuration), _swDoc)
      Dim propertyType As SwDmCustomInfoType
      Dim propertyValue As String = owner.GetCustomProperty(propertyData.Name, propertyType)
      If Not owner.AddCustomProperty(propertyData.NewName, propertyType, propertyValue) Then
        Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FilePropertyCouldNotBeWritten, propertyData.NewName))
      End If
      owner.DeleteCustomProperty(propertyData.Name)
      _swDoc.Save()
    Finally
      Try
        _swDoc.CloseDoc()
      Catch
        ' nop
      End Try
    End Try
  End Sub


  ''' <summary>
  ''' Maps the upper-cased extension to a type, with .SLDLFP treated as a part. For example,
  ''' "Bracket.sldasm" becomes ".SLDASM" and opens as an assembly, while ".step" throws before
  ''' anything is opened.
  ''' </summary>
  Private Sub GetConfigurationManager(ByVal propertyData As CustomProperty, ByVal openDocReadOnly As Boolean)
    If String.Compare(System.IO.Path.GetExtension(propertyData.FilePath).ToUpper(), ".SLDPRT") = 0 Then
      _documentType = SwDmDocumentType.swDmDocumentPart
    ElseIf String.Compare(System.IO.Path.GetExtension(propertyData.FilePath).ToUpper(), ".SLDASM") = 0 Then
      _documentType = SwDmDocumentType.swDmDocumentAssembly
    ElseIf String.Compare(System.IO.Path.GetExtension(propertyData.FilePath).ToUpper(), ".SLDDRW") = 0 Then
      _documentType = SwDmDocumentType.swDmDocumentDrawing
    ElseIf String.Compare(System.IO.Path.GetExtension(propertyData.FilePath).ToUpper(), ".SLDLFP") = 0 Then
      _documentType = SwDmDocumentType.swDmDocumentPart
    Else
      _documentType = SwDmDocumentType.swDmDocumentUnknown
    End If

    If _documentType <> SwDmDocumentType.swDmDocumentUnknown Then
      ' The COM application is created once per editor. If its latest supported file version
      ' exceeds 7000, it is fetched again with a key that Tools.GetDokumentManagerKey computes
      ' from that version.
      If _swDocMgr Is Nothing Then
        Dim swgen As SwDMClassFactory = CType(CreateObject("SwDocumentMgr.SwDMClassFactory"), SwDMClassFactory)
        _swDocMgr = swgen.GetApplication("YOUR_DOCUMENT_MANAGER_LICENSE_KEY")

        If Not _swDocMgr Is Nothing Then
          If _swDocMgr.GetLatestSupportedFileVersion() > 7000 Then
            _swDocMgr = swgen.GetApplication(Tools.GetDokumentManagerKey(_swDocMgr.GetLatestSupportedFileVersion(), "YOUR_KEY_SECRET"))
          End If
        End If
      End If

      Dim openError As SwDmDocumentOpenError
      _swDoc = CType(_swDocMgr.GetDocument(propertyData.FilePath, _documentType, openDocReadOnly, openError), SwDMDocument17)

      ' Each listed open error becomes its own exception. Any other result, success included,
      ' stores the configuration manager and sets the scope flag.
      Select Case openError
        Case SwDmDocumentOpenError.swDmDocumentOpenErrorFail
          Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_CantOpenFile, propertyData.FilePath))
        Case SwDmDocumentOpenError.swDmDocumentOpenErrorFileNotFound
          Throw New System.IO.FileNotFoundException(String.Format(My.Resources.Language.Global_Msg_FileNotFoundException, propertyData.FilePath))
        Case SwDmDocumentOpenError.swDmDocumentOpenErrorNonSW
          Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NotAnSwxDoc)
        Case SwDmDocumentOpenError.swDmDocumentOpenErrorFileReadOnly
          Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_FileIsReadOnly, propertyData.FilePath))
        Case SwDmDocumentOpenError.swDmDocumentOpenErrorFutureVersion
          Dim version As String = GetSwxVersion(_swDocMgr.GetLatestSupportedFileVersion())
          Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_VersionNotSupported, version))
        Case Else
          _swCfgMgr = _swDoc.ConfigurationManager

          If propertyData.Configuration.Length = 0 Then
            _propertyIsConfigurationSpecific = False
          Else
            _propertyIsConfigurationSpecific = True
          End If
      End Select

    Else
      Throw New System.ApplicationException(My.Resources.Language.Global_Msg_CouldntSpecifyFiletype)
    End If
  End Sub

  ''' <summary>
  ''' For example, 16000 gives 16 + 2015 - 8 = 2023, so the message reads SOLIDWORKS 2023. Because
  ''' "/" is floating division and CInt rounds, 16600 gives 2023.6 and then 2024.
  ''' </summary>
  Private Function GetSwxVersion(ByVal latestSupportedFileVersion As Integer) As String
    'DocumentManagerVersion to workable number => Result/1000 => Add 2015=> Substract 8 (offset)

    Dim offset As Integer = 8

    Dim converted As Double = latestSupportedFileVersion / 1000 + 2015 - offset

    Return String.Format("SOLIDWORKS {0}", CInt(converted))
  End Function

  ''' <summary>
  ''' An empty configuration checks document-level names. A named configuration on a drawing closes
  ''' the document and throws. Otherwise, a configuration not in the list returns False without
  ''' reading any properties.
  ''' </summary>
  Private Function CustomPropertyExists(ByVal propertyData As CustomProperty) As Boolean
    If propertyData.Configuration.Length = 0 Then
      Return CustomPropertyExistsHelper(propertyData)
    Else
      If propertyData.Configuration.Length > 0 And _documentType = SwDmDocumentType.swDmDocumentDrawing Then
        _swDoc.CloseDoc()
        Throw New ApplicationException(My.Resources.Language.Global_Msg_DrawingDontHaveConfigSpecificProperties)
      Else
        ' Configuration names compare case-sensitively here, so "default" does not find "Default".
        Dim config() As String = _swCfgMgr.GetConfigurationNames()
        If (config.Contains(propertyData.Configuration)) Then
          Return CustomPropertyExistsHelper(propertyData)
        Else
          Return False
        End If
      End If
    End If
  End Function

  Private Function CustomPropertyExistsHelper(ByVal propertyData As CustomProperty) As Boolean
    Dim properties() As String

    If _propertyIsConfigurationSpecific Then
      properties = CType(_swCfgMgr.GetConfigurationByName(propertyData.Configuration).GetCustomPropertyNames(), String())
    Else
      properties = CType(_swDoc.GetCustomPropertyNames(), String())
    End If

    If properties Is Nothing Then
      Return False
    End If

    ' Property names compare ignoring case, so a request for "Material" finds "MATERIAL".
    If properties.Contains(propertyData.Name, StringComparer.OrdinalIgnoreCase) Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Opens the document for writing and returns its configuration names, leaving it open for the
  ''' caller to close with Clear.
  ''' </summary>
  Public Overloads Function GetConfigurationNames(ByVal propertyData As CustomProperty) As String()

    GetConfigurationManager(propertyData, False)

    Return _swCfgMgr.GetConfigurationNames()

  End Function

  ''' <summary>
  ''' An empty configuration lists document-level names; otherwise the names come from that
  ''' configuration. The document stays open afterwards.
  ''' </summary>
  Public Overloads Function GetCustomPropertyNames(ByVal propertyData As CustomProperty) As String()

    Dim configs() As String
    GetConfigurationManager(propertyData, False)

    If propertyData.Configuration = "" Then
      configs = _swDoc.GetCustomPropertyNames
    Else
      configs = _swCfgMgr.GetConfigurationByName(propertyData.Configuration).GetCustomPropertyNames
    End If

    Return configs

  End Function

  ''' <summary>
  ''' Closes the current document and resets the per-document state, swallowing every error so it
  ''' can run when nothing is open; _swDocMgr is kept for reuse.
  ''' </summary>
  Public Sub Clear()
    Try
      Try
        _swDoc.CloseDoc()
      Catch

      End Try
      _swDoc = Nothing
      _swCfgMgr = Nothing
      _documentType = SwDmDocumentType.swDmDocumentUnknown
    Catch

    End Try

  End Sub

End Class
