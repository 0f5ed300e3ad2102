' Converts a Job and its tree of ActionItems to and from an XML document rooted at a SOLROTIAJob
' element, and rewrites values from older file versions while loading. Saving flattens the items
' depth first by Parent and ID, writes each action's metadata and every readable property of its
' instance by reflection, and then writes the job's save options. Loading reads the root's Culture
' and Version attributes and resolves each Action element against
' QuateTorConfiguration.ActionList. It then applies version-dependent rewrites and sets the
' writable properties back by reflection. GetPropertyInfo classifies each property, so both
' directions encode enums, passwords, list values, sizes and cultures the same way, and passwords
' pass through the nested Crypto class.
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Text.Encoding
Imports Convert = System.Convert
Imports System.Windows.Forms
Imports System.Xml
Imports QuateTor.Interfaces
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Globalization
Imports System.Drawing
Namespace QuateTor
''' <summary>
''' Helper made only of Shared members; the only state it keeps is the shared AES and MD5 providers
''' inside Crypto.
''' </summary>
Public Class JobFile
    ''' <summary>
    ''' Root element name for both writing and reading; a document whose root has another name loads
    ''' as a Job with no items.
    ''' </summary>
    Private Const CRootNode As String = "SOLROTIAJob"
    ''' <summary>
    ''' Written into the Version attribute; XmlToJob compares it with Val against the file's version
    ''' to detect newer files, and the migration branches compare the file's version with fixed
    ''' numbers.
    ''' </summary>
    Private Const CVersion As String = "7"
    ''' <summary>
    ''' Legt die <see cref="QuateTor.Job"/> als Xml fest.
    ''' </summary>
    ''' <param name="job">Zu verwendende <see cref="QuateTor.Job"/></param>
    ''' <param name="jobFile">Pfad der Quatetor-Datei.</param>
    ''' <remarks></remarks>
    Public Shared Sub Save(ByVal job As Job, ByVal jobFile As String)
        ' The whole document is built in memory before anything is written, so an exception from a
        ' property getter leaves the target file as it was.
        Dim xmlDoc As XmlDocument = JobToXml(job)
        xmlDoc.Save(jobFile)
    End Sub
    ''' <summary>
    ''' Gibt die <see cref="QuateTor.Job"/> als Xml zurück.
    ''' </summary>
    ''' <param name="job">Zu verwendende <see cref="QuateTor.Job"/></param>
    ''' <returns><see cref="String"/></returns>
    ''' <remarks></remarks>
    Public Shared Function SaveXml(ByVal job As Job) As String
        ' Same document as Save produces, returned as markup; LoadXml reads this form back.
        Dim xmlDoc As XmlDocument = JobToXml(job)
        Return xmlDoc.InnerXml
    End Function
    ''' <summary>
    ''' Wandelt die <see cref="QuateTor.Job"/> in ein <see cref="XmlDocument"/>.
    ''' </summary>
    ''' <param name="currentJob">Quatetor, die verwendet wird.</param>
    ''' <returns><see cref="XmlDocument"/></returns>
    ''' <remarks></remarks>
    Private Shared Function JobToXml(ByVal currentJob As Job) As XmlDocument

        Dim xmlDoc As New XmlDocument

        ' UTF-8 declaration; XmlDocument.Save honours it when writing the file.
        Dim xDecl As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xRoot As XmlElement = xmlDoc.CreateElement(CRootNode)
        ' DocumentElement is still Nothing here, so InsertBefore adds the declaration as the first
        ' child, and the root appended next follows it.
        xmlDoc.InsertBefore(xDecl, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(xRoot)
        ' Stores the job's JobFile value; LoadXml uses it as JobFile, while Load overrides it with
        ' the path that was opened.
        xRoot.SetAttribute("JobName", currentJob.JobFile)
        ' UI culture name such as "de-DE"; on load, a mismatch with the current UI culture can
        ' raise the translate question.
        xRoot.SetAttribute("Culture", Thread.CurrentThread.CurrentUICulture.Name)
        xRoot.SetAttribute("Version", CVersion)
        ' Records the executing assembly's version; none of the loading code here reads it.
        xRoot.SetAttribute("LibVersion", Assembly.GetExecutingAssembly().GetName().Version.ToString())

        Dim items As New List(Of ActionItem)
        ' Only items reachable from a top-level item (Parent "") through Parent links are
        ' collected, so an item whose parent chain does not lead to "" is not written.
        OrderedActionItemsFromJob("", items, currentJob)
        For Each ai As ActionItem In items
            AddActionitemInXml(ai, xmlDoc)
        Next

        ' Options are written after all Action elements; loading selects them by name, so their
        ' position does not matter.
        AddJobSaveOptionsXml(currentJob.SaveOptions, xmlDoc)

        Return xmlDoc
    End Function
    ''' <summary>
    ''' Erzeugt eine neue, sortierte Liste mit den übergebenen <see cref="ActionItem"/> des Jobs.
    ''' </summary>
    ''' <param name="parent">Parent der zu suchende <see cref="ActionItem"/>.</param>
    ''' <param name="aiList">Liste der <see cref="ActionItem"/> die hinzugefügt werden.</param>
    ''' <param name="currentJob">Quatetor, die verwendet wird.</param>
    ''' <remarks></remarks>
    Private Shared Sub OrderedActionItemsFromJob(ByVal parent As String, ByVal aiList As List(Of ActionItem), ByVal currentJob As Job)
        ' Depth first: for A (Parent ""), B (Parent = A's ID) and C (Parent ""), the list becomes
        ' A, B, C. Siblings keep their order from currentJob.ActionItems, and each call re-scans
        ' the whole collection.
        For Each ai As ActionItem In (From a As ActionItem In currentJob.ActionItems Where a.Parent = parent)
            aiList.Add(ai)
            ' Recursing with the item's ID collects its children right after it, before its next
            ' sibling.
            OrderedActionItemsFromJob(ai.ID, aiList, currentJob)
        Next
    End Sub
    ''' <summary>
    ''' Fügt die <see cref="ActionItem"/> als Xml hinzu.
    ''' </summary>
    ''' <param name="actionItem">Zu verwendende <see cref="ActionItem"/></param>
    ''' <param name="xmlDoc">Zu verwendende Xmldoc.</param>
    ''' <remarks></remarks>
    Private Shared Sub AddActionitemInXml(ByVal actionItem As ActionItem, ByVal xmlDoc As XmlDocument)
        Dim xElem As XmlElement
        Dim xAction As XmlElement
        ' One Action element with fixed child names; GetActionitemFromXml reads the same names
        ' back.
        xAction = xmlDoc.CreateElement("Action")
        xElem = xmlDoc.CreateElement("ID")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.ID))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("Parent")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Parent))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("Title")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Title))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("Enabled")
        ' Invariant culture gives "True"/"False", which Convert.ChangeType in GetActionitemFromXml
        ' parses back.
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Enabled.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("IgnoreError")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.IgnoreError.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("UseTimeout")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.UseTimeout.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("ReadOnlyForUser")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.ReadOnlyForUser.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        xAction.AppendChild(xElem)

        xElem = xmlDoc.CreateElement("Halt")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Halt.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("Description")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Description))
        xAction.AppendChild(xElem)
        xElem = xmlDoc.CreateElement("Expanded")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Expanded.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        xAction.AppendChild(xElem)

        xElem = xmlDoc.CreateElement("AssemblyName")
        ' Only the simple assembly name is stored; it becomes the second lookup key when the GUID
        ' does not resolve the action.
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Action.AssemblyName.Name))
        xAction.AppendChild(xElem)
        ' The same element is appended again further down; each AppendChild of a node already in
        ' the tree moves it to the end, so the root holds a single Action element per item.
        xmlDoc.DocumentElement.AppendChild(xAction)
        xElem = xmlDoc.CreateElement("ActionType")
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Action.ActionType.Name))
        xAction.AppendChild(xElem)

        xElem = xmlDoc.CreateElement("AssemblyVersion")
        ' The version is written for reference; the loading code here does not read
        ' AssemblyVersion.
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Action.AssemblyName.Version.ToString()))
        xAction.AppendChild(xElem)
        xmlDoc.DocumentElement.AppendChild(xAction)

        xElem = xmlDoc.CreateElement("ActionGuid")
        ' ActionGuid is the first key used to resolve the action on load.
        xElem.AppendChild(xmlDoc.CreateTextNode(actionItem.Action.Guid))
        xAction.AppendChild(xElem)
        xmlDoc.DocumentElement.AppendChild(xAction)

        xElem = xmlDoc.CreateElement("Properties")
        ' Fills the Properties element by reflection over the action instance.
        XML_PropertiesFromActionInstaceToXML(actionItem.ActionInstance, xmlDoc, xElem)
        xAction.AppendChild(xElem)
        xmlDoc.DocumentElement.AppendChild(xAction)
    End Sub
    ''' <summary>
    ''' Fügt die <see cref="Job.JobSaveOptions"/> als Xml hinzu.
    ''' </summary>
    ''' <param name="options">Zu verwendende <see cref="Job.JobSaveOptions"/></param>
    ''' <param name="xmlDoc">Zu verwendende Xmldoc.</param>
    ''' <remarks></remarks>
    Private Shared Sub AddJobSaveOptionsXml(ByVal options As Job.JobSaveOptions, ByVal xmlDoc As XmlDocument)
        Dim xElem As XmlElement
        Dim xOptions As XmlElement
        xOptions = xmlDoc.CreateElement("Options")

        ' FolderPath and FolderSubfolder are written only when FolderPath is non-empty; on load, a
        ' missing FolderSubfolder leaves its default.
        If options.FolderPath IsNot Nothing AndAlso options.FolderPath.Length > 0 Then
            xElem = xmlDoc.CreateElement("FolderPath")
            xElem.AppendChild(xmlDoc.CreateTextNode(options.FolderPath))
            xOptions.AppendChild(xElem)

            xElem = xmlDoc.CreateElement("FolderSubfolder")
            xElem.AppendChild(xmlDoc.CreateTextNode(options.FolderSubfolder.ToString(System.Globalization.CultureInfo.InvariantCulture)))
            xOptions.AppendChild(xElem)

        End If
        ' An empty search pattern is omitted and loads back as "".
        If options.FolderSearchPattern IsNot Nothing AndAlso options.FolderSearchPattern.Length > 0 Then
            xElem = xmlDoc.CreateElement("FolderSearchPattern")
            xElem.AppendChild(xmlDoc.CreateTextNode(options.FolderSearchPattern))
            xOptions.AppendChild(xElem)
        End If
        Try
            ' Trigger and parameter list are packed into one JobParameter and stored as its Base64
            ' text; an exception while building it drops only this element.
            Dim jp As New JobParameter("", options.ManualTrigger, options.ManualParameter)
            If jp IsNot Nothing Then
                xElem = xmlDoc.CreateElement("ManualJobParameter")
                xElem.AppendChild(xmlDoc.CreateTextNode(jp.Base64))
                xOptions.AppendChild(xElem)
            End If
        Catch ex As Exception
            'ignore
        End Try


        ' An Options element with no children is left out; GetOptionsFromXml returns early when it
        ' is missing, so the new job keeps its default options.
        If (xOptions.HasChildNodes) Then
            xmlDoc.DocumentElement.AppendChild(xOptions)
        End If
    End Sub

    ''' <summary>
    ''' Wandelt die Eigenschaften der <see cref="Action"/> in Xml.
    ''' </summary>
    ''' <param name="actionInstance">Zu verwendende <see cref="Action"/></param>
    ''' <param name="xmlDoc">Zu verwendende Xmldoc.</param>
    ''' <param name="prop">Zu verwendende Properties.</param>
    ''' <remarks></remarks>
    Private Shared Sub XML_PropertiesFromActionInstaceToXML(actionInstance As Object, xmlDoc As XmlDocument, prop As XmlElement)

        Dim xElem As XmlElement

        ' Every public readable property becomes a child element named after it, even read-only
        ' ones; the loader sets only writable properties and ignores the other elements.
        For Each p As PropertyInfo In actionInstance.GetType.GetProperties()
            If (p.CanRead) Then
                xElem = xmlDoc.CreateElement(p.Name)

                Dim value = p.GetValue(actionInstance, Nothing)
                If value Is Nothing Then
                    ' Nothing becomes an empty element; on load, an empty text is skipped for
                    ' Size, CultureInfo and non-string plain properties.
                    xElem.AppendChild(xmlDoc.CreateTextNode(""))
                Else
                    ' Classified with the current value, so list properties also get the value's
                    ' 1-based position in the attribute's list.
                    Dim pi As PropInfo = GetPropertyInfo(p, value)

                    ' Select Case compares the whole flag value, so a property with two flags
                    ' takes the Case Else path, such as an enum that also carries a ListAttribute
                    ' (Enum Or List = 5).
                    Select Case pi.Info
                        Case PropertyInfoEnum.Enum
                            ' Enums are stored as their numeric value, so a member with value 2 is
                            ' written as "2"; the loader accepts a number only if the enum defines
                            ' it.
                            xElem.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(CLng(value), System.Globalization.CultureInfo.InvariantCulture)))
                        Case PropertyInfoEnum.Password
                            ' Encrypted and stored as Base64 text; the loader decrypts it with the
                            ' same key unless the file's version is "1".
                            value = Crypto.Encrypt(value, "<encryption-key>")
                            xElem.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)))
                        Case PropertyInfoEnum.List
                            Dim xValue As String = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
                            xElem.AppendChild(xmlDoc.CreateTextNode(xValue))
                            ' A positive ListIndex means the raw value is in the attribute's list,
                            ' and the position is written as a 1-based Index attribute.
                            If pi.ListIndex > 0 Then
                                xElem.SetAttribute("Index", pi.ListIndex.ToString())
                            Else
                                ' Otherwise the value may be a translated entry: each list key is
                                ' translated through GetString, and the first key whose
                                ' translation equals the value supplies its position. With no
                                ' match, no Index attribute is written.
                                For Each l As String In pi.List
                                    If GetString(l, actionInstance) = xValue Then
                                        ' With List {"Yes","No"} and a value that translates from
                                        ' "No", Index becomes "2"; on load, Index 2 selects "No",
                                        ' and GetString translates it for the current culture.
                                        xElem.SetAttribute("Index", (pi.List.IndexOf(l) + 1).ToString())
                                        Exit For

                                    End If
                                Next
                            End If
                        Case PropertyInfoEnum.Size
                            ' Written as width;height, so 640 by 480 gives "640;480", the form the
                            ' loader's Size branch splits. Width and Height are read through late
                            ' binding.
                            xElem.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(String.Format("{0};{1}", value.Width, value.Height), System.Globalization.CultureInfo.InvariantCulture)))
                        Case Else
                            ' CultureInfo values also land here; their ToString gives the culture
                            ' name, such as "de-DE", which the loader passes to New CultureInfo.
                            xElem.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)))

                    End Select
                End If
                prop.AppendChild(xElem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Läd den Schlüssel eines Ressource.
    ''' </summary>
    ''' <param name="name">Name des Schlüssels.</param>
    ''' <param name="cls"><see cref="Object"/> der Klasse.</param>
    ''' <returns>Übersetzung, wenn es eine Ressource gibt, sonst der Schlüssel.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetString(ByVal name As String, ByVal cls As Object) As String
        Dim s As String = Nothing
        ' A Nothing key returns Nothing without touching resources.
        If name IsNot Nothing Then
            Dim r As ResourceManager
            Try
                Dim asm As Assembly = cls.GetType().Assembly
                ' The QuateTor.Lib assembly keeps its texts under the base name QuateTor.Language;
                ' any other assembly is looked up under its simple name plus ".Language".
                If asm.GetName().Name.Equals("QuateTor.Lib", StringComparison.OrdinalIgnoreCase) Then
                    r = New ResourceManager("QuateTor.Language", asm)
                Else
                    r = New ResourceManager(asm.GetName().Name & ".Language", asm)
                End If

                ' The returned set is discarded; the call only forces loading, so a missing
                ' resource set throws here and r becomes Nothing.
                r.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)
            Catch ex As Exception
                r = Nothing
            End Try
            If (r IsNot Nothing) Then
                s = r.GetString(name)
            End If
            ' A missing resource manager or key falls back to the key itself, so callers can tell
            ' an untranslated key by comparing the result with the input.
            If (s Is Nothing) Then
                s = name
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' Öffnet die Datei und legt die <see cref="Job"/> fest.
    ''' </summary>
    ''' <param name="jobFile">Zu öffnende Quatetor.</param>
    ''' <param name="withMessage">Wird bei Fehlern eine Fehlermeldung angezeigt.</param>
    ''' <remarks></remarks>
    Public Overloads Shared Function Load(ByVal jobFile As String, ByVal withMessage As Boolean) As Job
        ' Same as the three-argument overload without asking about a culture mismatch.
        Return Load(jobFile, withMessage, False)
    End Function
    ''' <summary>
    ''' Öffnet die Datei und legt die <see cref="Job"/> fest.
    ''' </summary>
    ''' <param name="jobFile">Zu öffnende Quatetor.</param>
    ''' <param name="withMessage">Wird bei Fehlern eine Fehlermeldung angezeigt.</param>
    ''' <param name="withLanguageMessage">Bei Sprachunterschieden Rückfrage.</param>
    ''' <remarks></remarks>
    Public Shared Overloads Function Load(ByVal jobFile As String, ByVal withMessage As Boolean, ByVal withLanguageMessage As Boolean) As Job
        ' Parse errors and any exception escaping XmlToJob end here; with withMessage the user
        ' sees the exception text, and the result is Nothing in both cases.
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(jobFile)
            ' Passing the path makes the loaded Job's JobFile the opened path instead of the
            ' JobName attribute.
            Return XmlToJob(xmlDoc, withMessage, withLanguageMessage, jobFile)
        Catch ex As Exception
            If withMessage Then
                MsgBox(String.Format(My.Resources.Language.JobFile_LoadXml_InvalidFormat, ex.Message), MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
            End If
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lädt die Xml oder gibt Nothing zurück.
    ''' </summary>
    ''' <param name="xml">Xml als <see cref="String"/></param>
    ''' <param name="withMessage">Wird bei Fehlern eine Fehlermeldung angezeigt.</param>
    ''' <returns><see cref="Job"/></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function LoadXml(ByVal xml As String, ByVal withMessage As Boolean) As Job
        ' Same as the three-argument overload without asking about a culture mismatch.
        Return LoadXml(xml, withMessage, False)
    End Function
    ''' <summary>
    ''' Lädt die Xml oder gibt Nothing zurück.
    ''' </summary>
    ''' <param name="xml">Xml als <see cref="String"/></param>
    ''' <param name="withMessage">Wird bei Fehlern eine Fehlermeldung angezeigt.</param>
    ''' <param name="withLanguageMessage">Bei Sprachunterschieden Rückfrage.</param>
    ''' <returns><see cref="Job"/></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function LoadXml(ByVal xml As String, ByVal withMessage As Boolean, ByVal withLanguageMessage As Boolean) As Job
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xml)
            ' No file name is passed, so JobFile is taken from the JobName attribute in the XML.
            Return XmlToJob(xmlDoc, withMessage, withLanguageMessage)
        Catch ex As Exception
            If withMessage Then
                MsgBox(String.Format(My.Resources.Language.JobFile_LoadXml_InvalidFormat, ex.Message), MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
            End If
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wandelt eine Xml in eine  <see cref="Job"/> um.
    ''' </summary>
    ''' <param name="xmlDoc">Eine Xml Datei, die umgewandelt wird.</param>
    ''' <param name="withMessage">Wird bei Fehlern eine Fehlermeldung angezeigt.</param>
    ''' <param name="withLanguageMessage">Bei Sprachunterschieden Rückfrage.</param>
    ''' <param name="fileName">Pfad der Quatetor-Datei.</param>
    ''' <returns><see cref="Job"/></returns>
    ''' <remarks></remarks>
    Private Shared Function XmlToJob(ByVal xmlDoc As XmlDocument, ByVal withMessage As Boolean, ByVal withLanguageMessage As Boolean, Optional ByVal fileName As String = "") As Job
        Dim newJob As New Job
        Dim xRoot As XmlElement = Nothing
        ' The local copy of the action list is not used further; action lookup reads
        ' QuateTorConfiguration.ActionList directly.
        Dim actionList As ActionList = QuateTorConfiguration.ActionList
        Dim newActionError As Boolean = False
        Dim doTranslate As Boolean = False
        ' Defaults for a missing root or missing attributes: a file without Version is treated as
        ' version 1, which applies every migration and reads passwords as plain text.
        Dim xCulture As String = "de-DE"
        Dim xVersion As String = "1"
        Try
            Dim xNodeList As XmlNodeList
            ' This XPath, evaluated on the document node, matches only a root element with exactly
            ' this name.
            xNodeList = xmlDoc.SelectNodes(CRootNode)
            If xNodeList.Count > 0 Then
                xRoot = DirectCast(xNodeList.Item(0), XmlElement)
                If xRoot.GetAttribute("Culture").Length > 0 Then
                    xCulture = xRoot.GetAttribute("Culture")
                End If
                If xRoot.GetAttribute("Version").Length > 0 Then
                    xVersion = xRoot.GetAttribute("Version")
                End If
            End If
            xNodeList = Nothing
        Catch ex As Exception
            'Ignore
        End Try
        ' Val("7") is 7, so a file with Version "8" counts as newer. With withMessage the user may
        ' still load it by answering Yes; without messages it is logged and rejected.
        If Val(CVersion) < Val(xVersion) Then
            If withMessage Then
                ' The empty Yes branch means any answer other than No continues loading.
                If MsgBox(My.Resources.Language.JobFile_LoadXml_NewerVersion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.Language.Global_Title) <> MsgBoxResult.No Then
                Else
                    Return Nothing
                End If
            Else
                Dim logger As New LogHelper
                logger.Log(IRunContext.LogLevel.Error, String.Format(My.Resources.Language.JobFile_LoadXml_NewerVersionError))
                Return Nothing
            End If
        End If

        ' Without a matching root, the empty Job created above is returned rather than Nothing.
        If xRoot IsNot Nothing Then
            If withLanguageMessage Then
                ' AndAlso asks the question only when the cultures differ; answering Yes sets
                ' doTranslate, and the items then keep the titles New ActionItem gave them instead
                ' of the stored ones.
                If (xCulture <> Thread.CurrentThread.CurrentUICulture.Name AndAlso
                    MsgBox(My.Resources.Language.JobFile_LoadXml_Translate, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.Language.Global_Title) = MsgBoxResult.Yes) Then
                    doTranslate = True
                End If
            End If
            Try
                Dim aiList As New List(Of ActionItem)

                ' Options are read before the actions; a missing Options element gives Nothing,
                ' which GetOptionsFromXml handles.
                GetOptionsFromXml(DirectCast(xRoot.SelectSingleNode("Options"), XmlElement), newJob.SaveOptions, xVersion)


                For Each node In xRoot.SelectNodes("Action")
                    Dim ai As ActionItem = GetActionitemFromXml(DirectCast(node, XmlElement), doTranslate, xVersion)
                    ' A DummyAction placeholder or non-empty property error text marks the job as
                    ' having load problems, but the item is still kept in the list.
                    If (TypeOf ai.ActionInstance Is DummyAction OrElse Not String.IsNullOrEmpty(ai.Message)) Then
                        newActionError = True
                    End If
                    aiList.Add(ai)
                Next
                ' Row numbering is switched off while the items are added and done once afterwards
                ' by BuildRowNr.
                newJob.AutobuildRowNr = False
                ' Tree order is rebuilt from Parent and ID, so Action elements may appear in any
                ' order in the XML; items whose parent chain does not reach "" are not added to
                ' the job.
                CopyOrderedActionItemsToJob("", aiList, newJob)
                newJob.AutobuildRowNr = True
                newJob.BuildRowNr()
                If String.IsNullOrEmpty(fileName) Then
                    newJob.JobFile = xRoot.GetAttribute("JobName")
                Else
                    newJob.JobFile = fileName
                End If
                ' One summary message covers all unresolved or faulty actions; the job is still
                ' returned.
                If newActionError And withMessage Then
                    MsgBox(My.Resources.Language.JobFile_LoadXml_ActionNotLoadedOrProblem, MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
                End If
            Catch ex As Exception
                If withMessage Then
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
                End If
                ' Any exception while reading options or actions discards the whole job.
                newJob = Nothing
            End Try
        End If

        Return newJob
    End Function
    ''' <summary>
    ''' Erzeugt eine neue, sortierte Liste mit den übergebenen <see cref="ActionItem"/> des Jobs neu.
    ''' </summary>
    ''' <param name="parent">Parent der zu suchende <see cref="ActionItem"/>.</param>
    ''' <param name="aiList">Liste der <see cref="ActionItem"/> die hinzugefügt werden.</param>
    ''' <param name="targetJob">Quatetor, die verwendet wird.</param>
    ''' <remarks></remarks>
    Private Shared Sub CopyOrderedActionItemsToJob(ByVal parent As String, ByVal aiList As List(Of ActionItem), ByVal targetJob As Job)
        ' Same depth-first walk as OrderedActionItemsFromJob, but over the loaded list, adding
        ' into targetJob.ActionItems.
        For Each ai As ActionItem In (From a As ActionItem In aiList Where a.Parent = parent)
            targetJob.ActionItems.Add(ai)
            CopyOrderedActionItemsToJob(ai.ID, aiList, targetJob)
        Next
    End Sub


    ''' <summary>
    ''' Wandelt eine Xml in eine  <see cref="ActionItem"/> um.
    ''' </summary>
    ''' <param name="xmlAction">Xml des Action.</param>
    ''' <param name="defaultTitle">Wird der Standartname verwendet.</param>
    ''' <param name="fileVersion">Version der Quatetor, die geladen wird.</param>
    ''' <returns><see cref="ActionItem"/></returns>
    ''' <remarks></remarks>
    Private Shared Function GetActionitemFromXml(ByVal xmlAction As XmlElement, ByVal defaultTitle As Boolean, ByVal fileVersion As String) As ActionItem
        Dim aiAssemblyName As String = GetInnerText(xmlAction, "AssemblyName")
        Dim aiTypeName As String = GetInnerText(xmlAction, "ActionType")
        ' A missing ActionGuid gives "", which skips the GUID lookup below.
        Dim aiGuid As String = GetInnerText(xmlAction, "ActionGuid", "")
        ' Keeps the type name as stored, before the renames below, for migrations that depend on
        ' the former type.
        Dim aType As String = aiTypeName

        ' Version 1 files: names starting with QuateTor4All become "QuateTor" followed by
        ' everything after the first ten characters, and GetFileNames in the Common assembly is
        ' looked up as GetFiles.
        If Val(fileVersion) < 2 Then
            If aiAssemblyName.StartsWith("QuateTor4All", StringComparison.CurrentCultureIgnoreCase) Then
                Mid(aiAssemblyName, 1, 10) = "QuateTor"
                aiAssemblyName = "QuateTor" & Right(aiAssemblyName, Len(aiAssemblyName) - 10)
            End If
            Select Case aiAssemblyName
                Case "QuateTor.Actions.Common"
                    Select Case aiTypeName
                        Case "GetFileNames"
                            aiTypeName = "GetFiles"
                    End Select
            End Select
        End If
        ' Versions below 3: GetVariableOfList is looked up as SetVariable; GetVariable, GetFiles
        ' and GetFilesFromUser, and every SolidWorksTest action, are looked up in the Intern
        ' assembly.
        If Val(fileVersion) < 3 Then
            Select Case aiAssemblyName
                Case "QuateTor.Actions.Common"
                    Select Case aiTypeName
                        Case "GetVariableOfList"
                            aiTypeName = "SetVariable"
                        Case "GetVariable", "GetFiles", "GetFilesFromUser"
                            aiAssemblyName = "QuateTor.Actions.Intern"
                    End Select
                Case "QuateTor.Actions.SolidWorksTest"
                    aiAssemblyName = "QuateTor.Actions.Intern"
            End Select
        End If
        Dim foundAction As Action = Nothing

        ' Resolution tries, in order, the GUID, then assembly plus type name, then a unique type
        ' name.
        If aiGuid <> "" Then
            Dim actionsGuid = QuateTorConfiguration.ActionList.Actions.
                Where(Function(act) act.Guid.Equals(aiGuid, StringComparison.OrdinalIgnoreCase))
            ' When several actions share the GUID, the one whose type name also matches wins;
            ' otherwise the first GUID match is used.
            If actionsGuid.Count > 1 Then
                Dim actions = QuateTorConfiguration.ActionList.Actions.
                    Where(Function(act) act.Guid.Equals(aiGuid, StringComparison.OrdinalIgnoreCase) AndAlso act.ActionType.Name.Equals(aiTypeName, StringComparison.OrdinalIgnoreCase))

                If actions.Count > 0 Then
                    foundAction = actions.First
                Else
                    foundAction = actionsGuid.First
                End If
            ElseIf actionsGuid.Count > 0 Then
                foundAction = actionsGuid.First
            End If
        End If
        ' Fallback by assembly simple name and type name, ignoring case; entries whose ActionType
        ' is String are excluded.
        If foundAction Is Nothing Then
            Dim actions = QuateTorConfiguration.ActionList.Actions.
                Where(Function(act) act.AssemblyName.Name.Equals(aiAssemblyName, StringComparison.OrdinalIgnoreCase) AndAlso act.ActionType.Name.Equals(aiTypeName, StringComparison.OrdinalIgnoreCase) AndAlso act.ActionType IsNot GetType(String))

            If actions.Count > 0 Then
                foundAction = actions.First
            End If
        End If
        ' Last resort: type name alone, accepted only when exactly one action has it, so a name
        ' found in two assemblies stays unresolved.
        If foundAction Is Nothing Then
            Dim actions = QuateTorConfiguration.ActionList.Actions.
                Where(Function(act) act.ActionType.Name.Equals(aiTypeName, StringComparison.OrdinalIgnoreCase) AndAlso act.ActionType IsNot GetType(String))

            If actions.Count = 1 Then
                foundAction = actions.First
            End If
        End If

        Dim newItem As ActionItem
        If foundAction IsNot Nothing Then
            newItem = New ActionItem(foundAction)


            With newItem
                .ID = GetInnerText(xmlAction, "ID")
                .Parent = GetInnerText(xmlAction, "Parent")
                ' Convert.ChangeType turns "True"/"False" into Boolean. Missing elements default
                ' to True for Enabled and Expanded and to False for IgnoreError, ReadOnlyForUser
                ' and Halt; unparseable text throws, and from XmlToJob that discards the whole
                ' job.
                .Enabled = Convert.ChangeType(GetInnerText(xmlAction, "Enabled", True.ToString(System.Globalization.CultureInfo.InvariantCulture)), .Enabled.GetType(), System.Globalization.CultureInfo.InvariantCulture)
                .IgnoreError = Convert.ChangeType(GetInnerText(xmlAction, "IgnoreError", False.ToString(System.Globalization.CultureInfo.InvariantCulture)), .IgnoreError.GetType(), System.Globalization.CultureInfo.InvariantCulture)
                ' A missing UseTimeout element keeps the value the new item already has.
                .UseTimeout = Convert.ChangeType(GetInnerText(xmlAction, "UseTimeout", .UseTimeout.ToString(System.Globalization.CultureInfo.InvariantCulture)), .UseTimeout.GetType(), System.Globalization.CultureInfo.InvariantCulture)
                .ReadOnlyForUser = Convert.ChangeType(GetInnerText(xmlAction, "ReadOnlyForUser", False.ToString(System.Globalization.CultureInfo.InvariantCulture)), .ReadOnlyForUser.GetType(), System.Globalization.CultureInfo.InvariantCulture)
                .Expanded = Convert.ChangeType(GetInnerText(xmlAction, "Expanded", True.ToString(System.Globalization.CultureInfo.InvariantCulture)), .Expanded.GetType(), System.Globalization.CultureInfo.InvariantCulture)
                .Halt = Convert.ChangeType(GetInnerText(xmlAction, "Halt", False.ToString(System.Globalization.CultureInfo.InvariantCulture)), .Halt.GetType(), System.Globalization.CultureInfo.InvariantCulture)
                .Description = GetInnerText(xmlAction, "Description")
                ' When the translate question was answered Yes, the stored title is ignored.
                If Not defaultTitle Then
                    .Title = GetInnerText(xmlAction, "Title")
                End If

            End With
            ' Returns accumulated error text; the property values that converted are already set
            ' on the instance even when others failed.
            Dim errorText As String = XmlToPropertiesFromActionInstace(newItem.ActionInstance, aiGuid, DirectCast(xmlAction.SelectSingleNode("Properties"), XmlElement), fileVersion, aiAssemblyName, aiTypeName, aType)
            If Not String.IsNullOrEmpty(errorText) Then
                newItem.HasErrors = True
                ' Items with property errors are expanded and carry the text in Message, which
                ' XmlToJob counts as a load problem.
                newItem.Expanded = True
                newItem.Message = errorText
            End If

            ' A version 1 GetFileNames action, now resolved as GetFiles, gets OnlyFilenames True
            ' and SubDirectory False through late binding.
            If (Val(fileVersion) < 2 AndAlso (aiTypeName = "GetFiles" And aType = "GetFileNames")) Then
                With CObj(newItem.ActionInstance)
                    .OnlyFilenames = True
                    .SubDirectory = False
                End With
            End If

        Else
            ' An unresolved action becomes a disabled DummyAction placeholder that keeps ID,
            ' Parent and Title, so the tree stays intact; its Properties element is not read.
            Dim da As New DummyAction()
            Dim asm As Assembly = da.GetType().Assembly

            Dim act As New Action(da.GetType, "", asm.GetName(), "", Nothing)
            newItem = New ActionItem(act)
            With newItem
                .ID = GetInnerText(xmlAction, "ID")
                .Parent = GetInnerText(xmlAction, "Parent")
                .Title = GetInnerText(xmlAction, "Title")
                .Enabled = False
                .IgnoreError = False
                .ReadOnlyForUser = False
                .Expanded = True
                .HasErrors = True
                .Message = My.Resources.Language.JobFile_GetActionitemFromXml_ActionNotLoaded
            End With
            Dim logger As New LogHelper
            ' The log entry names the title, type and assembly that could not be found.
            logger.Log(IRunContext.LogLevel.Error, String.Format(My.Resources.Language.JobFile_GetActionitemFromXml_ActionNotFound, newItem.Title, aiTypeName, aiAssemblyName))

        End If

        Return newItem
    End Function
    ''' <summary>
    ''' Liest den Innertext aus.
    ''' </summary>
    ''' <param name="xmlAction">DomElement des Actions.</param>
    ''' <param name="name">Name des Elements.</param>
    ''' <param name="defaultValue">Defaultwert.</param>
    ''' <param name="returnNothingIfElementNotExists">Liefert nichts zurück, wenn kein Element vorhanden ist.</param>
    ''' <returns>Wert oder defaultwert.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetInnerText(ByVal xmlAction As XmlElement, ByVal name As String, Optional ByVal defaultValue As String = "", Optional ByVal returnNothingIfElementNotExists As Boolean = False) As String
        Dim str As String
        Try
            ' name is an XPath relative to xmlAction; callers here pass a child element name.
            Dim xElem As XmlElement = DirectCast(xmlAction.SelectSingleNode(name), XmlElement)
            If xElem Is Nothing Then
                ' This flag lets XmlToPropertiesFromActionInstace tell a missing element from an
                ' empty one: without a <Foo> element the result is Nothing and the property stays
                ' untouched, while <Foo/> gives "".
                If returnNothingIfElementNotExists Then
                    str = Nothing
                    Return str
                End If
                str = defaultValue
                Return str
            End If
            str = xElem.InnerText
        Catch ex As Exception
            ' Any exception during lookup, such as a match that is not an element, yields
            ' defaultValue.
            str = defaultValue
        End Try
        Return str
    End Function
    ''' <summary>
    ''' Lädt ein Attribut eines Elements.
    ''' </summary>
    ''' <param name="xmlAction">DomElement des Actions.</param>
    ''' <param name="name">Name des Elements.</param>
    ''' <param name="attributeName">Name des Attributs.</param>
    ''' <param name="defaultValue">Defaultwert.</param>
    ''' <returns>Wert oder defaultwert.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetInnerTextAttribute(ByVal xmlAction As XmlElement, ByVal name As String, ByVal attributeName As String, Optional ByVal defaultValue As String = "") As String
        Dim str As String
        Try
            Dim xElem As XmlElement = DirectCast(xmlAction.SelectSingleNode(name), XmlElement)
            If xElem Is Nothing Then
                str = defaultValue
                Return str
            End If
            Dim value As String = xElem.GetAttribute(attributeName)
            ' A missing element, a missing attribute or an empty attribute all give defaultValue;
            ' the List branch of the loader relies on this with "0".
            If (value Is Nothing OrElse value.Length = 0) Then
                value = defaultValue
            End If
            str = value
        Catch ex As Exception
            str = defaultValue
        End Try
        Return str
    End Function
    ''' <summary>
    ''' Wandelt das Xml in Eigenschaften einer <see cref="QuateTor.Interfaces.IAction"/> in ein Eigenschaftsdokument um.
    ''' </summary>
    ''' <param name="actionInstance">Instanz des Action.</param>
    ''' <param name="actionGuid">Instanz des Action.</param>
    ''' <param name="prop">Xml, das die Eigenschaften enthält.</param>
    ''' <param name="fileVersion">Version der Quatetor, die geladen wird.</param>
    ''' <param name="asmName">Assemblyname der Aktion.</param>
    ''' <param name="actionType">Typname der Aktion.</param>
    ''' <param name="originalActionType">Ursprünglicher Typname der Aktion.</param>
    ''' <returns>Fehlertext.</returns>
    ''' <remarks></remarks>
    Private Shared Function XmlToPropertiesFromActionInstace(ByVal actionInstance As IAction, actionGuid As String, ByVal prop As XmlElement, ByVal fileVersion As String, ByVal asmName As String, ByVal actionType As String, ByVal originalActionType As String) As String
        Dim errorText As String = ""
        ' Only writable public properties are set; elements for read-only or unknown properties
        ' are ignored.
        For Each p As PropertyInfo In actionInstance.GetType.GetProperties()
            If p.CanWrite Then
                ' Nothing when the element is missing; unless a migration below supplies a value,
                ' Nothing leaves the property at the value the fresh instance already has.
                Dim result As String = GetInnerText(prop, p.Name, "", True)
                ' Versions below 3: for actions migrated from GetVariableOfList, Name comes from
                ' the old Variable element and Value from the old Liste element wrapped in percent
                ' signs, so "Liste1" becomes "%Liste1%".
                If Val(fileVersion) < 3 Then
                    Select Case asmName
                        Case "QuateTor.Actions.Common"
                            Select Case actionType
                                Case "SetVariable"
                                    Select Case originalActionType
                                        Case "GetVariableOfList"
                                            Select Case p.Name.ToLower()
                                                Case "name"
                                                    result = GetInnerText(prop, "Variable")
                                                Case "value"
                                                    result = GetInnerText(prop, "Liste")
                                                    If result IsNot Nothing Then
                                                        If Not result.StartsWith("%") Then
                                                            result = "%" & result
                                                        End If
                                                        If Not result.EndsWith("%") Then
                                                            result = result & "%"
                                                        End If
                                                    End If
                                            End Select
                                    End Select
                            End Select
                    End Select

                End If
                ' Versions below 5: non-empty values of properties whose VariableAttribute has
                ' OnlyVariable are wrapped in percent signs, so "Pfad" and "%Pfad" both become
                ' "%Pfad%".
                If Val(fileVersion) < 5 Then
                    If result IsNot Nothing AndAlso result.Length > 0 Then
                        Dim attributes As Object() = p.GetCustomAttributes(GetType(VariableAttribute), True)
                        If attributes IsNot Nothing AndAlso attributes.Count() > 0 Then
                            Dim attr = TryCast(attributes(0), VariableAttribute)
                            If attr IsNot Nothing AndAlso attr.OnlyVariable Then
                                If Not result.StartsWith("%") Then
                                    result = "%" & result
                                End If
                                If Not result.EndsWith("%") Then
                                    result = result & "%"
                                End If
                            Else

                                Select Case asmName
                                    Case "QuateTor.Actions.ViewBox"
                                        ' For ViewBoxInfo without a stored GUID, three GUID
                                        ' properties are wrapped unless the value starts with "{"
                                        ' or ends with "}", so "{abc" stays as it is.
                                        If actionType = "ViewBoxInfo" AndAlso actionGuid.Length = 0 AndAlso Not result.StartsWith("{") AndAlso Not result.EndsWith("}") Then
                                            Select Case p.Name.ToLower()
                                                Case "ClassGuid".ToLower(), "ClassAreaGuid".ToLower(), "LinkAreaGuid".ToLower()
                                                    If Not result.StartsWith("%") Then
                                                        result = "%" & result
                                                    End If
                                                    If Not result.EndsWith("%") Then
                                                        result = result & "%"
                                                    End If
                                            End Select
                                        End If
                                    Case "QuateTor.Actions.Intern"
                                        ' For FileInfo without a stored GUID, values without a
                                        ' backslash are wrapped and values containing one stay as
                                        ' paths: "Datei" becomes "%Datei%", and "C:\a.txt" is
                                        ' unchanged.
                                        If actionType = "FileInfo" AndAlso actionGuid.Length = 0 AndAlso Not result.Contains("\") Then
                                            Select Case p.Name.ToLower()
                                                Case "FilePath".ToLower(), "ClassAreaGuid".ToLower(), "LinkAreaGuid".ToLower()
                                                    If Not result.StartsWith("%") Then
                                                        result = "%" & result
                                                    End If
                                                    If Not result.EndsWith("%") Then
                                                        result = result & "%"
                                                    End If
                                            End Select
                                        End If
                                End Select
                            End If

                        End If
                    End If

                End If
                ' Versions below 6: this action's password is encrypted here, so the Password
                ' branch below decrypts it back to the same text.
                If Val(fileVersion) < 6 Then
                    Select Case actionGuid.ToUpper()
                        Case "{F3E819C0-1471-451F-833F-BDD2A7B8E706}"
                            Select Case p.Name.ToLower()
                                Case "password"
                                    result = Crypto.Encrypt(result, "<encryption-key>")
                            End Select
                    End Select
                End If

                ' Versions below 7: for this action, a stored "wrong" in any letter case becomes
                ' "False" before conversion.
                If Val(fileVersion) < 7 Then
                    Select Case actionGuid.ToUpper()
                        Case "{07A683C1-B731-46D2-8CA8-80947FCADED6}"
                            Select Case p.Name.ToLower()
                                Case "wert"
                                    If result IsNot Nothing AndAlso result.ToLower().Equals("wrong") Then
                                        result = "False"
                                    End If
                            End Select
                    End Select
                End If
                ' Files written with the current CVersion "7" also enter this branch.
                ' TextQualifierStart and TextQualifierEnd both take the old single TextQualifier
                ' element when it exists and otherwise keep their own value.
                If Val(fileVersion) < 8 Then
                    Select Case actionGuid.ToUpper()
                        Case "{31DDB6DD-7A5D-4D6B-9ABF-E1CEB9AC6506}"
                            Select Case p.Name.ToLower()
                                Case "TextQualifierStart".ToLower()
                                    Dim v = GetInnerText(prop, "TextQualifier", "", True)
                                    If v IsNot Nothing Then
                                        result = v
                                    End If
                                Case "TextQualifierEnd".ToLower()
                                    Dim v = GetInnerText(prop, "TextQualifier", "", True)
                                    If v IsNot Nothing Then
                                        result = v
                                    End If
                            End Select
                    End Select
                End If
                ' A Nothing result skips the property; conversion failures below are collected
                ' instead of thrown.
                If result IsNot Nothing Then
                    Try
                        ' Classified with the stored text, so ListIndex is the text's position in
                        ' the raw list, or 0 when it is not there.
                        Dim pi As PropInfo = GetPropertyInfo(p, result)

                        Select Case pi.Info
                            Case PropertyInfoEnum.Size
                                If (Not String.IsNullOrEmpty(result)) Then
                                    ' "640;480" becomes Size(640, 480); text without exactly two
                                    ' numeric parts is ignored without an error.
                                    Dim sizes As String() = Split(result, ";")
                                    If sizes IsNot Nothing AndAlso sizes.Count = 2 AndAlso IsNumeric(sizes(0)) AndAlso IsNumeric(sizes(1)) Then
                                        Dim s As New Size(CInt(sizes(0)), CInt(sizes(1)))
                                        p.SetValue(actionInstance, s, Nothing)
                                    End If
                                End If
                            Case PropertyInfoEnum.CultureInfo
                                If Not String.IsNullOrEmpty(result) Then
                                    Dim ci As CultureInfo = Nothing
                                    ' An invalid culture name is swallowed, and the property keeps
                                    ' its value.
                                    Try
                                        ci = New CultureInfo(result)
                                    Catch

                                    End Try
                                    If Not ci Is Nothing Then
                                        p.SetValue(actionInstance, ci, Nothing)
                                    End If

                                End If
                            Case PropertyInfoEnum.Enum
                                ' Numeric text is applied only when the enum defines it, so "99"
                                ' for an enum without that value is skipped silently; a member
                                ' name is parsed directly, and an unknown name throws into the
                                ' error text.
                                If IsNumeric(result) Then
                                    If [Enum].IsDefined(p.PropertyType, [Enum].Parse(p.PropertyType, result)) Then
                                        p.SetValue(actionInstance, [Enum].Parse(p.PropertyType, result), Nothing)
                                    End If
                                Else
                                    p.SetValue(actionInstance, DirectCast([Enum].Parse(p.PropertyType.UnderlyingSystemType, result), [Enum]), Nothing)
                                End If
                            Case PropertyInfoEnum.Password
                                ' Only files whose version is exactly "1" keep plain-text
                                ' passwords; other versions are decrypted, and text that fails
                                ' decryption becomes an empty string.
                                If fileVersion = "1" Then
                                    p.SetValue(actionInstance, Convert.ChangeType(result, p.PropertyType, System.Globalization.CultureInfo.InvariantCulture), Nothing)
                                Else
                                    p.SetValue(actionInstance, Convert.ChangeType(Crypto.Decrypt(result, "<encryption-key>"), p.PropertyType, System.Globalization.CultureInfo.InvariantCulture), Nothing)
                                End If
                            Case PropertyInfoEnum.List
                                ' When the raw text is not in the list, the 1-based Index
                                ' attribute picks the list key and GetString supplies its
                                ' translation; an index beyond the list throws into the error
                                ' text.
                                If pi.ListIndex = 0 Then
                                    Dim iIndex As Integer = CInt(GetInnerTextAttribute(prop, p.Name, "Index", "0"))
                                    If iIndex > 0 Then
                                        result = GetString(pi.List(iIndex - 1), actionInstance)
                                    End If
                                End If
                                p.SetValue(actionInstance, Convert.ChangeType(result, p.PropertyType, System.Globalization.CultureInfo.InvariantCulture), Nothing)
                            Case Else
                                ' Empty text is applied only to String properties; other types
                                ' keep their current value.
                                If (Not String.IsNullOrEmpty(result) OrElse p.PropertyType Is GetType(String)) Then
                                    p.SetValue(actionInstance, ConvertToPropType(result, p.PropertyType), Nothing)
                                End If
                        End Select

                    Catch ex As Exception
                        ' Errors are joined one per line, so several failed properties show
                        ' together in the item's Message.
                        If Not String.IsNullOrEmpty(errorText) Then
                            errorText = errorText & vbNewLine
                        End If
                        Dim propertyText As String = p.Name

                        ' When the property has a DisplayName that translates, the message uses
                        ' the translation; otherwise it uses the property name.
                        Dim attributes As Object() = p.GetCustomAttributes(GetType(System.ComponentModel.DisplayNameAttribute), True)
                        If attributes IsNot Nothing AndAlso attributes.Count() > 0 Then
                            Dim displayAttr = TryCast(attributes(0), System.ComponentModel.DisplayNameAttribute)
                            Dim s = displayAttr.DisplayName
                            Dim newVal = GetString(s, actionInstance)
                            ' GetString returns the key unchanged when no translation exists, so
                            ' inequality means a translated name was found.
                            If Not newVal.Equals(s) Then
                                propertyText = newVal
                            End If
                        End If
                        errorText = errorText & String.Format("Fehler: {0} konnte nicht auf '{1}' gesetzt werden.", propertyText, result)
                    End Try
                End If
            End If
        Next p
        Return errorText
    End Function
    ''' <summary>
    ''' Wandelt ein Objekt auf den Typ um, wenn es null ist, 
    ''' </summary>
    ''' <param name="value">Wert als Objekt.</param>
    ''' <param name="targetType">Type</param>
    ''' <returns><see cref="GetType(Object)"/></returns>
    ''' <exception cref="Exception">If the type is not nullable and the value is null, or if the value is 
    ''' not assignable and cannot be converted to the type.</exception>
    ''' <exception cref="InvalidCastException">If no default conversion from value to the type exists.</exception>
    ''' <remarks></remarks>
    Private Shared Function ConvertToPropType(ByVal value As Object, ByVal targetType As Type) As Object

        Dim obj As Object = Nothing
        If Not targetType Is Nothing Then
            Dim isNullable As Boolean
            ' For a Nullable(Of T) target, realType is T, so Integer? with "5" gives 5.
            Dim realType As Type = Nullable.GetUnderlyingType(targetType)
            isNullable = Not realType Is Nothing
            If realType Is Nothing Then
                realType = targetType
            End If

            ' Nothing for a non-nullable target throws, which the caller records as a property
            ' error.
            If value Is Nothing AndAlso Not isNullable Then
                Throw New Exception("Cant attrib null on non nullable. ")
            End If
            ' Nothing and DBNull both yield Nothing; everything else goes through
            ' invariant-culture ChangeType, which throws on unparseable text.
            obj = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, realType, System.Globalization.CultureInfo.InvariantCulture))
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Wandelt das Xml in Job options um.
    ''' </summary>
    ''' <param name="xmlOption">Xml, das die Optionen enthält.</param>
    ''' <param name="options">Zu füllende <see cref="Job.JobSaveOptions"/></param>
    ''' <param name="fileVersion">Version der Quatetor, die geladen wird.</param>
    ''' <remarks></remarks>
    Private Shared Sub GetOptionsFromXml(ByVal xmlOption As XmlElement, ByVal options As Job.JobSaveOptions, fileVersion As String)
        If xmlOption Is Nothing Then
            Return
        End If

        ' Missing elements give "", which replaces whatever FolderPath held before.
        options.FolderPath = GetInnerText(xmlOption, "FolderPath", "")
        Dim folderSubFolder As String = GetInnerText(xmlOption, "FolderSubfolder", "")
        ' FolderSubfolder is parsed only when present, and "True"/"False" map to Boolean.
        If Not String.IsNullOrEmpty(folderSubFolder) Then
            options.FolderSubfolder = Convert.ChangeType(folderSubFolder, GetType(Boolean), System.Globalization.CultureInfo.InvariantCulture)
        End If

        options.FolderSearchPattern = GetInnerText(xmlOption, "FolderSearchPattern", "")
        ' Versions below 4 stored the trigger and each parameter as separate elements; later
        ' versions store one Base64 ManualJobParameter as written by AddJobSaveOptionsXml, and
        ' decode errors there are swallowed.
        If Val(fileVersion) < 4 Then
            options.ManualTrigger = GetInnerText(xmlOption, "ManualTrigger", "")
            ' Values are appended to whatever ManualParameter already holds rather than replacing
            ' it.
            For Each node As XmlElement In xmlOption.SelectNodes("ManualParameter")
                options.ManualParameter.Add(node.InnerText)
            Next
        Else
            Try
                Dim jobParam As String = GetInnerText(xmlOption, "ManualJobParameter")
                If Not String.IsNullOrEmpty(jobParam) Then
                    Dim jp As New JobParameter(jobParam)
                    If jp IsNot Nothing Then
                        options.ManualTrigger = jp.Trigger
                        ' AddRange likewise appends the decoded parameters to the existing list.
                        options.ManualParameter.AddRange(jp.Parameter)
                    End If
                End If
            Catch ex As Exception
                'ignore
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Lädt im Quatetor-Verzeichnis eine Logdatei und wandelt sie in ein <see cref="JobParameter"/>.
    ''' </summary>
    ''' <param name="filePath">Name der Datei.</param>
    ''' <param name="log">Log der Datei.</param>
    ''' <returns><see cref="JobParameter"/></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadLog(ByVal filePath As String, Optional ByRef log As String = Nothing) As JobParameter
        Dim jp As JobParameter = Nothing
        ' A missing file returns Nothing and leaves log as it was passed.
        If IO.File.Exists(filePath) Then
            ' The full text is returned through log whenever the file exists, even if no parameter
            ' block is found.
            log = System.IO.File.ReadAllText(filePath, System.Text.Encoding.Default)

            ' Contains is case-sensitive, while the IndexOf calls below ignore case; both find the
            ' first occurrence.
            If log.Contains("<JobParameter>") AndAlso log.Contains("</JobParameter>") Then
                Dim index As Integer = log.IndexOf("<JobParameter>", StringComparison.OrdinalIgnoreCase)
                ' For "abc<JobParameter>x</JobParameter>", index is 3, the closing tag starts at
                ' 18, and length is 18 - 3 + 15 = 30, covering the whole block.
                Dim length As Integer = log.IndexOf("</JobParameter>", StringComparison.OrdinalIgnoreCase) - index + "</JobParameter>".Length
                Dim xml As String = log.Substring(index, length)
                Try
                    ' Text that JobParameter cannot parse yields Nothing.
                    jp = New JobParameter(xml)
                Catch ex As Exception
                    'nothing
                End Try
            End If
        End If
        Return jp
    End Function


    ''' <summary>
    ''' Wandelt eine Liste von <see cref="ActionItem"/> in Xml um.
    '''</summary>
    ''' <param name="list">Eine <see cref="list"/> von <see cref="ActionItem"/>, die umgewandelt wird.</param>
    ''' <returns><see cref="String"/></returns>
    ''' <remarks></remarks>
    Public Shared Function ActionitemsToXml(ByVal list As List(Of ActionItem)) As String

        ' Writes items in the order given, without tree sorting, and without JobName, LibVersion
        ' or Options; XmlToActionitems reads this form.
        Dim xmlDoc As New XmlDocument

        Dim xDecl As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xRoot As XmlElement = xmlDoc.CreateElement(CRootNode)
        ' The Version attribute lets XmlToActionitems apply the same migrations as a job file.
        xRoot.SetAttribute("Version", CVersion)
        xmlDoc.InsertBefore(xDecl, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(xRoot)
        xRoot.SetAttribute("Culture", Thread.CurrentThread.CurrentUICulture.Name)

        For Each ai As ActionItem In list
            AddActionitemInXml(ai, xmlDoc)
        Next

        Return xmlDoc.InnerXml()
    End Function
    ''' <summary>
    ''' Wandelt eine Xml in einer Liste von <see cref="ActionItem"/> um.
    '''</summary>
    ''' <param name="xml">Xml mit <see cref="ActionItem"/>.</param>
    ''' <returns><see cref="List(Of ActionItem)"/></returns>
    ''' <remarks></remarks>
    Public Shared Function XmlToActionitems(ByVal xml As String) As List(Of ActionItem)
        Dim xmlDoc As New XmlDocument
        Dim xRoot As XmlElement = Nothing
        Dim actionList As ActionList = QuateTorConfiguration.ActionList
        ' Empty input and malformed XML give Nothing, whereas a valid document with another root
        ' gives an empty list.
        If String.IsNullOrEmpty(xml) Then
            Return Nothing
        End If
        Try
            xmlDoc.LoadXml(xml)
        Catch ex As Exception
            Return Nothing
        End Try

        Dim xVersion As String = "1"
        Try
            Dim xNodeList As XmlNodeList
            xNodeList = xmlDoc.SelectNodes(CRootNode)
            If xNodeList.Count > 0 Then
                xRoot = DirectCast(xNodeList.Item(0), XmlElement)
                ' The version read here drives the same migrations as in XmlToJob, but a newer
                ' version is not rejected.
                xVersion = xRoot.GetAttribute("Version")
                If xVersion Is Nothing Then
                    xVersion = "1"
                End If
            End If
            xNodeList = Nothing
        Catch ex As Exception
            'Ignore
        End Try

        Dim items As New List(Of ActionItem)

        If xRoot IsNot Nothing Then
            Try

                ' Titles are always read, items keep document order without tree rebuilding, and
                ' an exception stops the loop and returns the items read so far.
                For Each node In xRoot.SelectNodes("Action")
                    Dim ai As ActionItem = GetActionitemFromXml(DirectCast(node, XmlElement), False, xVersion)
                    items.Add(ai)
                Next

            Catch ex As Exception

            End Try
        End If

        Return items
    End Function
    ''' <summary>
    ''' Ermittelt die Eigenschaften eines <see cref="QuateTor.Interfaces.IAction"/> und liefert die Eigenschaft <see cref="PropInfo"/> zurück.
    ''' </summary>
    ''' <param name="pi"><see cref="PropertyInfo"/> im Action.</param>
    ''' <param name="value">Wert, der in den Typ übertragen wird.</param>
    ''' <returns><see cref="PropInfo"/></returns>
    ''' <remarks></remarks>
    Private Shared Function GetPropertyInfo(ByVal pi As PropertyInfo, ByVal value As Object) As PropInfo
        Dim pp As New PropInfo

        ' The property type sets at most one of Enum, Size or CultureInfo; the attribute bits
        ' below are added on top.
        If pi.PropertyType.IsEnum Then
            pp.Info = pp.Info Or PropertyInfoEnum.Enum
        ElseIf pi.PropertyType Is GetType(Size) Then
            pp.Info = pp.Info Or PropertyInfoEnum.Size
        ElseIf pi.PropertyType Is GetType(CultureInfo) Then
            pp.Info = pp.Info Or PropertyInfoEnum.CultureInfo
        End If


        ' False excludes inherited attributes, unlike the VariableAttribute lookup in the loader,
        ' which passes True.
        Dim attributes As Object() = pi.GetCustomAttributes(False)

        If attributes.Length > 0 Then 'transfer in attributes

            Dim i As Integer
            For i = 0 To attributes.Length - 1
                Dim match As Boolean
                ' match is always True, so each test reduces to the TypeOf check.
                match = True
                If match = (TypeOf attributes(i) Is System.ComponentModel.PasswordPropertyTextAttribute) Then
                    pp.Info = pp.Info Or PropertyInfoEnum.Password
                ElseIf match = (TypeOf attributes(i) Is QuateTor.Interfaces.ListAttribute) Then
                    pp.Info = pp.Info Or PropertyInfoEnum.List
                    ' The attribute's values become the list whose 1-based positions are stored in
                    ' the Index attribute.
                    pp.List = DirectCast(attributes(i), QuateTor.Interfaces.ListAttribute).Values
                    If value IsNot Nothing Then
                        ' 1-based, so "B" in {"A","B"} gives 2, and a value not in the list gives
                        ' 0; a Nothing value leaves ListIndex at 0.
                        pp.ListIndex = pp.List.IndexOf(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)) + 1
                    End If

                End If
            Next i
        End If
        Return pp
    End Function

    ''' <summary>
    ''' Eigenschaften eines Wertes.
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum PropertyInfoEnum
        ''' <summary>
        ''' Powers of two, so GetPropertyInfo can combine them with Or.
        ''' </summary>
        [Enum] = 1
        Password = 2
        List = 4
        Size = 8
        CultureInfo = 16
    End Enum
    ''' <summary>
    ''' Klasse für Informationen über eine Eigenschaft.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class PropInfo
        ''' <summary>
        ''' Info starts at 0, so a property with no special type or attribute takes the Case Else
        ''' path in both directions.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Eigenschaft des Wertes als Enum
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Info() As PropertyInfoEnum = CType(0, PropertyInfoEnum)
        ''' <summary>
        ''' Liste der Werte, wenn sie <see cref="PropertyInfoEnum.List"/> oder 
        ''' <see cref="PropertyInfoEnum.Enum"/> ist.
        ''' </summary>
        ''' <returns>List(Of String)</returns>
        ''' <remarks></remarks>
        Public Property List() As List(Of String)
        ''' <summary>
        ''' Index des Wertes der Liste <see cref="PropInfo.List"/>.
        ''' </summary>
        ''' <returns>Integer</returns>
        ''' <remarks></remarks>
        Public Property ListIndex() As Integer = 0
    End Class

    ''' <summary>
    ''' Symmetric string encryption for password properties: the key is hashed to an AES key, and
    ''' the cipher text is carried as Base64.
    ''' </summary>
    Private Class Crypto

        ''' <summary>
        ''' One provider is shared by both methods, and each call sets Key and Mode on it before
        ''' creating a transform.
        ''' </summary>
        Private Shared ReadOnly AesProvider As New AesCryptoServiceProvider()
        Private Shared ReadOnly Md5Provider As New MD5CryptoServiceProvider()

        Private Shared Function MD5Hash(ByVal value As String) As Byte()
            ' The MD5 of the key's ASCII bytes is 16 bytes long, so AES runs with a 128-bit key.
            Return Md5Provider.ComputeHash(ASCII.GetBytes(value))
        End Function

        Public Shared Function Encrypt(ByVal stringToEncrypt As String, ByVal key As String) As String
            AesProvider.Key = MD5Hash(key)
            ' ECB mode uses no IV, so Decrypt needs only the same key to reverse this output.
            AesProvider.Mode = CipherMode.ECB
            Dim buffer As Byte() = UTF8.GetBytes(stringToEncrypt)

            ' Base64 output fits into XML text nodes.
            Return Convert.ToBase64String(AesProvider.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
        End Function


        Public Shared Function Decrypt(ByVal encryptedString As String, key As String) As String
            Try
                AesProvider.Key = MD5Hash(key)
                AesProvider.Mode = CipherMode.ECB
                Dim buffer As Byte() = Convert.FromBase64String(encryptedString)

                Return UTF8.GetString(AesProvider.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
            Catch ex As Exception
                ' Any failure, such as text that is not Base64, a wrong key or bad padding,
                ' returns an empty string, so a damaged stored password loads as empty instead of
                ' adding to the error text.
                Return String.Empty
            End Try
        End Function
    End Class

End Class
End Namespace
