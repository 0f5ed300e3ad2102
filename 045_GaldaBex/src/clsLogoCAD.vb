' Wraps a late-bound COM automation object of a CAD application so callers can open, save, close,
' export and set parameters on drawings. The constructor either attaches to a running instance or
' starts a new one, trying one ProgID and then a fallback. It records whether the application was
' already running, and Quit uses that record to leave such an instance alive unless forced. Most
' members work on the application's active document, so members that take a path first look the
' document up in the Documents collection or activate it. Drawing parameters are read and written
' by building DRWMGR command strings and passing them to EvalText.
Imports System.IO

Public Class clsLogoCAD
#Region "Declarations"
    ''' <summary>
    ''' True when the application's process was found before this instance attached; Quit and
    ''' Finalize then only release the COM reference unless fForcequit is set.
    ''' </summary>
    Dim mfLogoCAD_wasOpen As Boolean = False
    ''' <summary>
    ''' Late-bound application object through which every member dispatches; Nothing means no
    ''' connection, which isNothing reports and most members turn into a thrown exception.
    ''' </summary>
    Dim moLogoCAD As Object
    ''' <summary>
    ''' Cache of the last visibility set through the Visible property; the getter returns this
    ''' instead of asking the application.
    ''' </summary>
    Dim mfVisible As Boolean = True
    ''' <summary>
    ''' Set when the fallback ProgID answered; the first SaveAs overload then skips the FWAIT
    ''' command after DXF and DWG export.
    ''' </summary>
    Dim mfIsRZI As Boolean = False
    ''' <summary>
    ''' Outputformat
    ''' </summary>
    Public Enum eOutPutFormat
        TIF = 10
        JPG = 20
        PIC = 30
        DXF = 40
        DWG = 50
        PDF = 60
        Electrical = 0
    End Enum
    ''' <summary>
    ''' OpenDoc reports failure by throwing, so it returns only AllreadyOpen or Opened.
    ''' </summary>
    Public Enum eOpenResult
        Err = 0
        AllreadyOpen = 1
        Opened = 2
    End Enum
#End Region
#Region "Initialize & Terminate"
    ''' <summary>
    ''' Initialises LogoCAD-Object. Starts LogoCAD if it is not running.
    ''' </summary>
    ''' <param name="fVisible">Shows</param>
    Public Sub New(ByVal fVisible As Boolean)
        Try
            ' The process check runs before connecting so the instance knows whether it started
            ' the application itself or joined one that was already running.
            mfLogoCAD_wasOpen = Diagnostics.Process.GetProcessesByName("lcwine").Length > 0
            If mfLogoCAD_wasOpen Then
                ' GetObject with an empty path attaches to the running instance; if the first
                ' ProgID fails, the fallback ProgID is tried and mfIsRZI is set.
                Try
                    moLogoCAD = GetObject("", "Triga.TrigaApplication")
                Catch ex As Exception
                    moLogoCAD = GetObject("", "IBSystem.Application")
                    mfIsRZI = True
                End Try
            Else
                ' No process was found, so CreateObject starts a new instance, using the same
                ' ProgID order and fallback flag.
                Try
                    moLogoCAD = CreateObject("Triga.TrigaApplication")
                Catch ex As Exception
                    moLogoCAD = CreateObject("IBSystem.Application")
                    mfIsRZI = True
                End Try

            End If
            ' The Visible setter throws when moLogoCAD is Nothing; the outer Catch absorbs that,
            ' so a failed connection leaves the object with isNothing True instead of failing
            ' construction.
            Me.Visible = fVisible
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Initialises LogoCad-Object with Visible = True
    ''' </summary>
    Public Sub New()
        ' Same connection logic as the other constructor, with visibility fixed to True.
        Try
            mfLogoCAD_wasOpen = Diagnostics.Process.GetProcessesByName("lcwine").Length > 0
            If mfLogoCAD_wasOpen Then
                Try
                    moLogoCAD = GetObject("", "Triga.TrigaApplication")
                Catch ex As Exception
                    moLogoCAD = GetObject("", "IBSystem.Application")
                    mfIsRZI = True
                End Try
            Else
                Try
                    moLogoCAD = CreateObject("Triga.TrigaApplication")
                Catch ex As Exception
                    moLogoCAD = CreateObject("IBSystem.Application")
                    mfIsRZI = True
                End Try
            End If
            Visible = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Destructor
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            ' Quit(False) closes an instance started here, discarding its documents and killing
            ' the process; an instance that was already running is only released.
            If Not Me.isNothing Then Me.Quit(False)
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "File"
    ''' <summary>
    ''' Öffnt eine Zeichuung im LogoCAD
    ''' </summary>
    ''' <param name="sFilePath">Vollständiger Pfad zur Datei</param>
    ''' <param name="lShowDrawing">0: All Layer aufziehen, Fenster nicht fit. 1: Fenster fit</param>
    ''' <param name="fReadonly">Ist das Dokument Readonly?</param>
    ''' <returns>eOpenResult</returns>
    Public Function OpenDoc(ByVal sFilePath As String, ByVal lShowDrawing As Long, Optional ByVal fReadonly As Boolean = False) As eOpenResult
        Dim iReadOnly As Integer = 0
        Dim lResult As eOpenResult = eOpenResult.Opened
        Try
            ' A read-only open passes 1 to Open; otherwise the file's ReadOnly attribute is
            ' cleared first so the application can write the file back.
            If fReadonly Then
                iReadOnly = 1
            Else
                RemoveWriteProtection(sFilePath)
            End If
            If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
            ' The scan compares Filename exactly and only changes the result value; Open is still
            ' called for a file that is already open.
            For Each oDocument In moLogoCAD.Documents
                If oDocument.Filename = sFilePath Then
                    lResult = eOpenResult.AllreadyOpen
                    Exit For
                End If
            Next
            moLogoCAD.Documents.Open(sFilePath, lShowDrawing, iReadOnly)
            Return lResult
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.OpenDoc: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Speichert das aktive LogoCAD-Dokument
    ''' </summary>
    ''' <returns>True, wenn gespeichert wurde. </returns>
    Public Function SaveDoc(Optional ByVal sFilePath As String = "") As Boolean
        Dim oDocument As Object
        
        Try
            If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
            ' With no path given, the active document is saved unless it is read-only, in which
            ' case nothing is saved and False is returned.
            If sFilePath = String.Empty Then
                If Me.IsReadOnly = False Then
                    ' A Save result of 1 counts as success and triggers removal of the .ZB1
                    ' backup; True is returned whatever Save returned.
                    If moLogoCAD.ActiveDocument.Save() = 1 Then
                        Me.DeleteBackUpFiles(moLogoCAD.ActiveDocument.Fullname)
                    End If
                    Return True
                Else
                    Return False
                End If
            End If
    
            ' A given path is matched against Fullname, not Filename as in OpenDoc; no match
            ' returns False without saving anything.
            For Each oDocument In moLogoCAD.Documents
                If oDocument.Fullname = sFilePath Then
                    If oDocument.Save() = 1 Then
                        Me.DeleteBackUpFiles(oDocument.Fullname)
                    End If
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.SaveDoc: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Schließt das aktive Dokument
    ''' </summary>
    Public Function CloseDoc(ByVal fSave As Boolean, Optional ByVal sFilePath As String = "") As Boolean
        Dim oDocument As Object
        Try
            If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
            ' With a path, only a document whose Fullname matches is saved if fSave is set, and
            ' then closed; when nothing matches, the method still returns True.
            If sFilePath <> String.Empty Then
                For Each oDocument In moLogoCAD.Documents
                    If oDocument.Fullname = sFilePath Then
                        If fSave Then oDocument.Save()
                        oDocument.Close()
                        ' Releasing the runtime callable wrapper drops the COM reference now
                        ' instead of waiting for garbage collection.
                        If Runtime.InteropServices.Marshal.IsComObject(oDocument) Then Runtime.InteropServices.Marshal.ReleaseComObject(oDocument)
                        oDocument = Nothing
                        Exit For
                    End If
                Next
            Else
                ' Saving goes through SaveDoc, so a read-only active document is closed without
                ' being saved.
                If fSave Then SaveDoc()
                oDocument = moLogoCAD.ActiveDocument
                oDocument.Close(0, 0)
                If Runtime.InteropServices.Marshal.IsComObject(oDocument) Then Runtime.InteropServices.Marshal.ReleaseComObject(oDocument)
                oDocument = Nothing
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.CloseDoc: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Schließt alle Dokumente
    ''' </summary>
    Public Sub CloseAllDocs(Optional ByVal fSaveUnsavedChanges As Boolean = False)
        Dim i
        Try
            If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
            ' Iterates from the last index down so closing a document does not shift the indices
            ' still to be visited; with Count = 3 the loop visits 2, 1, 0.
            For i = moLogoCAD.Documents.Count - 1 To 0 Step -1
                ' Activation is needed because IsUnsaved, SaveDoc and the Close call all act on
                ' ActiveDocument.
                moLogoCAD.Documents(i).Activate()
                If fSaveUnsavedChanges Then
                    If Me.IsUnsaved Then
                        SaveDoc()
                    End If
                End If
                moLogoCAD.ActiveDocument.Close(0, 0)
            Next
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.CloseAllDocs: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Schreibt einen VAR-Wert. VarName, Blockname und Attributname müssen identisch sein.
    ''' </summary>
    Public Function WriteProperty(ByVal sBlock As String, ByVal sAttribute As String, ByVal sValue As String, Optional ByVal fRebuild As Boolean = False) As Boolean
        Try

            If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
            moLogoCAD.EvalText("DRWMGR(""PARAMSET"";""" & moLogoCAD.ActiveDocument.LOGOCADName & """;""" & sBlock & ".." & sAttribute & """;""" & sValue & """)")
            moLogoCAD.EvalText("DRWMGR(""PARAMAPPLY"";""" & moLogoCAD.ActiveDocument.LOGOCADName & """)")
            moLogoCAD.ActiveDocument.Save()
            Return True
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.WriteProperty: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Setzt Varwert, Rebuild braucht nicht mehr zu laufen.
    ''' </summary>
    ''' <param name="sFilename">Name des Files</param>
    ''' <param name="sBlock">Blockname</param>
    ''' <param name="sAttribute">Variablen-Name</param>
    ''' <param name="sValue">Wert der Variablen</param>
    ''' <param name="fRebuild">Rebuild-Flag</param>
    Public Function WriteProperty(ByVal sFilename As String, ByVal sBlock As String, ByVal sAttribute As String, ByVal sValue As String, Optional ByVal fRebuild As Boolean = False) As Boolean
        Dim oTarget As Object = Nothing
        Try

            If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
            ' The target is found by Filename, and an unmatched name throws "File not open"
            ' instead of falling back to the active document.
            For Each oDoc In moLogoCAD.Documents
                If oDoc.Filename = sFilename Then
                    oTarget = oDoc
                    Exit For
                End If
            Next
            If oTarget Is Nothing Then
                Throw New Exception("File not open: " & sFilename)
            Else
                moLogoCAD.EvalText("DRWMGR(""PARAMSET"";""" & oTarget.LOGOCADName & """;""" & sBlock & ".." & sAttribute & """;""" & sValue & """)")
                moLogoCAD.EvalText("DRWMGR(""PARAMAPPLY"";""" & oTarget.LOGOCADName & """)")
                oTarget.Save()
                Return True
            End If
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.WriteProperty: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Liest einen VAR-Wert. VarName, Blockname und Attributname müssen identisch sein.
    ''' </summary>
    Public Function ReadProperty(ByVal sBlock As String, ByVal sAttribute As String) As String
        Try
            ' PARAMGET's result from EvalText is returned as the value; with no connection, the
            ' call fails and is rethrown with the method prefix.
            Return moLogoCAD.EvalText("DRWMGR(""PARAMGET"";""" & moLogoCAD.ActiveDocument.LOGOCADName & """;""" & sBlock & ".." & sAttribute & """)")
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.ReadProperty: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Beendet LogoCAD inklusive den Prozess
    ''' </summary>
    ''' <param name="fForcequit">true=beendet LogoCAD auch wenn es nicht von dieser Instanz gestartet wurde.</param>
    Public Sub Quit(ByVal fForcequit As Boolean, Optional ByVal fSaveUnsavedChanges As Boolean = False)
        Dim i As Object
        Try
            ' Only releases the reference when there is no connection, or when the application was
            ' already running and quitting is not forced.
            If moLogoCAD Is Nothing OrElse (mfLogoCAD_wasOpen And fForcequit = False) Then
                If moLogoCAD IsNot Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(moLogoCAD)
                moLogoCAD = Nothing
            Else
                ' Otherwise closes every document the same way CloseAllDocs does, quits the
                ' application, then kills any process still running under the name checked in the
                ' constructor.
                For i = moLogoCAD.Documents.Count - 1 To 0 Step -1
                    moLogoCAD.Documents(i).Activate()
                    If fSaveUnsavedChanges Then
                        If Me.IsUnsaved Then
                            SaveDoc()
                        End If
                    End If
                    moLogoCAD.ActiveDocument.Close(0, 0)
                Next
                moLogoCAD.Quit()
                For Each prProcess As Process In Process.GetProcessesByName("lcwine")
                    prProcess.Kill()
                Next
                moLogoCAD = Nothing
            End If
        Catch ex As Exception
            ' Any failure during shutdown falls through to killing the processes, so the
            ' application does not stay running after a failed Quit.
            For Each prProcess As Process In Process.GetProcessesByName("lcwine")
                prProcess.Kill()
            Next
        End Try
    End Sub

    Public Function SaveAs(ByVal sOutPutPath As String, ByVal Format As eOutPutFormat) As Boolean
        Dim sTemp As String = String.Empty
        Dim DXFOutFile As String
        DXFOutFile = String.Empty
        Try
            ' Strips the extension so each format can add its own; "C:\out\plan.pdf" becomes
            ' "C:\out\plan".
            sTemp = Path.Combine(Path.GetDirectoryName(sOutPutPath), Path.GetFileNameWithoutExtension(sOutPutPath))
            Select Case Format
                Case eOutPutFormat.TIF
                    ' TIF export prints the active document, and a Print result of 1 counts as
                    ' success.
                    If moLogoCAD.ActiveDocument.Print(-1, "TIF", "#" & sTemp, "TIF") = 1 Then
                        Return True
                    Else
                        Return False
                    End If
                Case eOutPutFormat.JPG
                Case eOutPutFormat.PIC
                Case eOutPutFormat.DXF
                    DXFOutFile = sTemp & ".DXF"
                    ' The export filename and DXFOUT.FILETYP (1 here, 0 for DWG) are set before
                    ' DxfOut runs, because the command reads them from those variables.
                    moLogoCAD.VarSet("EXPORT.FILENAME", "#" & DXFOutFile)
                    moLogoCAD.VarSet("DXFOUT.FILETYP", 1)
                    moLogoCAD.EvalText("DxfOut (""#" & DXFOutFile & """; ""U:DXFOUT"")")
                    If mfIsRZI = False Then
                        moLogoCAD.EvalText("LCEXEC(""FWAIT 187 1 0"")")
                    End If
                Case eOutPutFormat.DWG
                    DXFOutFile = sTemp & ".DWG"
                    moLogoCAD.VarSet("EXPORT.FILENAME", "#" & DXFOutFile)
                    moLogoCAD.VarSet("DXFOUT.FILETYP", 0)
                    moLogoCAD.EvalText("DxfOut (""#" & DXFOutFile & """; ""U:DXFOUT"")")
                    If mfIsRZI = False Then
                        moLogoCAD.EvalText("LCEXEC(""FWAIT 187 1 0"")")
                    End If
                ' PDF export sets the PDF flag and saves the active document as Export.zei in the
                ' temp folder, then copies the resulting Export.pdf to the target path.
                Case eOutPutFormat.PDF
                    Dim sSourcepath As String = String.Empty
                    Dim fResult As Boolean = False
                    sSourcepath = moLogoCAD.ActiveDocument.FullName
                    moLogoCAD.VarSet("ImageSave.File.PDF", 1)
                    fResult = (moLogoCAD.ActiveDocument.SaveAs(Path.GetTempPath & "Export.zei"))
                    ' The flag is reset right after the save so later saves do not also write a
                    ' PDF.
                    moLogoCAD.VarSet("ImageSave.File.PDF", 0)
                    If File.Exists(Path.GetTempPath & "Export.pdf") Then File.Copy(Path.GetTempPath & "Export.pdf", sTemp & ".pdf", True)
                    ' The active document is now the temp copy, so it is closed unsaved, the temp
                    ' files are deleted and the source path is reopened.
                    Me.CloseDoc(False)
                    If File.Exists(Path.GetTempPath & "Export.zei") Then File.Delete(Path.GetTempPath & "Export.zei")
                    If File.Exists(Path.GetTempPath & "Export.pdf") Then File.Delete(Path.GetTempPath & "Export.pdf")
                    Me.OpenDoc(sSourcepath, 0)
                    Return fResult
            End Select
        Catch ex As Exception
            ' Errors here are shown in a message box instead of thrown, and the function returns
            ' its default of False.
            MsgBox("clsLogoCad.SaveAs: " & ex.Message)
        End Try
    End Function
    Public Function SaveAs(ByVal sSourcePath As String, ByVal sOutPutPath As String, ByVal Format As eOutPutFormat) As Boolean
        Dim oCADDoc As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim DXFOutFile As String
        DXFOutFile = String.Empty
        Try
            ' The source document is found by Filename; if none matches, the result is False and
            ' no export runs.
            For Each oDoc In moLogoCAD.Documents
                If oDoc.Filename = sSourcePath Then
                    oCADDoc = oDoc
                    Exit For
                End If
            Next
            If oCADDoc Is Nothing Then
                Return False
            Else
                sTemp = Path.Combine(Path.GetDirectoryName(sOutPutPath), Path.GetFileNameWithoutExtension(sOutPutPath))
                Select Case Format
                    Case eOutPutFormat.TIF
                        If oCADDoc.Print(-1, "TIF", "#" & sTemp, "TIF") = 1 Then
                            Return True
                        Else
                            Return False
                        End If
                    Case eOutPutFormat.PDF
                    Case eOutPutFormat.JPG
                    Case eOutPutFormat.PIC
                    Case eOutPutFormat.DXF
                        ' The target is activated because the DxfOut command works on the active
                        ' document; this overload always sends FWAIT, whatever mfIsRZI holds.
                        oCADDoc.Activate()
                        DXFOutFile = sTemp & ".DXF"
                        moLogoCAD.VarSet("EXPORT.FILENAME", "#" & DXFOutFile)
                        moLogoCAD.VarSet("DXFOUT.FILETYP", 1)
                        moLogoCAD.EvalText("DxfOut (""#" & DXFOutFile & """; ""U:DXFOUT"")")
                        moLogoCAD.EvalText("LCEXEC(""FWAIT 187 1 0"")")
                    Case eOutPutFormat.DWG
                        oCADDoc.Activate()
                        DXFOutFile = sTemp & ".DWG"
                        moLogoCAD.VarSet("EXPORT.FILENAME", "#" & DXFOutFile)
                        moLogoCAD.VarSet("DXFOUT.FILETYP", 0)
                        moLogoCAD.EvalText("DxfOut (""#" & DXFOutFile & """; ""U:DXFOUT"")")
                        moLogoCAD.EvalText("LCEXEC(""FWAIT 187 1 0"")")
                    Case Else
                End Select

            End If
        Catch ex As Exception
        End Try
    End Function

#End Region
#Region "operations"
    ''' <summary>
    ''' Rebuild
    ''' </summary>
    Public Sub Rebuild()
        Try
            ' Redraws all drawings through DRWMGR, whatever document is active.
            moLogoCAD.EvalText("DRWMGR(""REDRAW"";""ALL"";""QUICK"")")
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.Rebuild: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuild for just one image in LogoCAD
    ''' </summary>
    Public Sub Rebuild(ByVal sPath)
        Dim caDoc, moDrawing
        Try
            ' The current active document is remembered so it can be reactivated after each
            ' Fullname match has been activated and rebuilt.
            caDoc = moLogoCAD.ActiveDocument
            For Each moDrawing In moLogoCAD.documents
                If moDrawing.Fullname = sPath Then
                    moDrawing.Activate()
                    moLogoCAD.Rebuild()
                End If
            Next
            If Not caDoc Is Nothing Then caDoc.Activate()
        Catch ex As Exception
            Throw New Exception("clsLogoCAD.Rebuild: " & ex.Message)
        End Try
    End Sub
#End Region
#Region "properties"
    ''' <summary>
    ''' Setzt und ließt die LogoCAD-Sichtbarkeit
    ''' </summary>
    ''' <value>true=visible, false=invisible</value>
    ''' <returns>true=visible, false=invisible</returns>
    Public Property Visible() As Boolean
        Get
            Return mfVisible
        End Get
        Set(ByVal Value As Boolean)
            Try
                If moLogoCAD Is Nothing Then Throw New Exception("moLogoCAD = nothing")
                If Value Then
                    ' The application expects 1 or 0 instead of a Boolean, and the cache is
                    ' updated only after the assignment succeeds.
                    moLogoCAD.Visible = 1
                    mfVisible = True
                Else
                    moLogoCAD.Visible = 0
                    mfVisible = False
                End If
            Catch ex As Exception
                Throw New Exception("clsLogoCAD.SaveDoc: " & ex.Message)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Ist LogoCAD nicht gestartet?
    ''' </summary>
    Public ReadOnly Property isNothing() As Boolean
        Get
            Return moLogoCAD Is Nothing
        End Get
    End Property
    ''' <summary>
    ''' Ist das Dokument geändert worden?
    ''' </summary>
    Public ReadOnly Property IsUnsaved() As Boolean
        Get
            Try
                ' The application reports Saved = 0 for a changed document, which is returned here
                ' as True.
                Return CBool(moLogoCAD.ActiveDocument.Saved = 0)
            Catch ex As Exception
                Throw New Exception("clsLogoCAD.AktivDocNeedsSave: " & ex.Message)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Zugriffsschutz prüfen
    ''' </summary>
    ''' <returns>true - wenn readonly</returns>
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            ' A ReadOnly value of 1 means read-only; COM errors here are not wrapped and reach the
            ' caller as they are.
            If moLogoCAD.ActiveDocument.ReadOnly = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region
#Region "Helpers"

    Private Sub DeleteBackUpFiles(ByVal sOriginalFilename As String)
        Try
            ' Builds the backup path from the same folder and base name, so "C:\d\plan.zei" gives
            ' "C:\d\plan.ZB1"; File.Delete does not throw when that file is absent.
            System.IO.File.Delete(Path.GetDirectoryName(sOriginalFilename) & "\" & Path.GetFileNameWithoutExtension(sOriginalFilename) & ".ZB1")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function RemoveWriteProtection(ByVal sFile As String) As Boolean
        Dim fiFileInfo As FileInfo
        RemoveWriteProtection = True
        ' Returns False for a missing file or a failed attribute change, and True otherwise,
        ' including when the file was not read-only.
        If Not System.IO.File.Exists(sFile) Then
            RemoveWriteProtection = False
        Else
            fiFileInfo = New System.IO.FileInfo(sFile)
            With fiFileInfo
                Try
                    ' Xor runs only after the ReadOnly bit is found set, so it clears just that
                    ' bit: ReadOnly plus Archive becomes Archive.
                    If (.Attributes And System.IO.FileAttributes.ReadOnly) <> 0 Then .Attributes = .Attributes Xor System.IO.FileAttributes.ReadOnly
                Catch ex As Exception
                    Return False
                End Try
            End With
        End If
    End Function


#End Region

End Class
