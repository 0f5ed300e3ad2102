' Gives each selected page of an IPrintDocument an output format and a copy count, then prints
' those pages. After Load, callers set OutputControl, OutputGroup, Copies, Page and User and call
' Run. Run resolves formats for all selected pages before printing any, so a lookup error throws
' before anything is printed. OutputControl chooses the path: empty or the alternative keyword
' measures each page against the input formats, an input format name forces that input, and an
' output format name is used directly. Resolution goes through the user's group and an output
' group's assignments, with fallbacks.
Imports System.ComponentModel
Imports QuateTor.Print.My.Resources

Public Class PrintPreparations
    ''' <summary>
    ''' Nothing until Load succeeds.
    ''' </summary>
    Private _printConfiguratuion As PrintConfiguration

    Public Function Load(filePrintConfiguration As String) As Boolean
        ' Cleared first so that a failed load leaves no earlier configuration in use.
        _printConfiguratuion = Nothing
        Dim nf As New PrintConfiguration
        If Not nf.Load(filePrintConfiguration) Then
            Return False
        End If
        _printConfiguratuion = nf
        Return True
    End Function
    ''' <summary>
    ''' Empty, the localized alternative keyword, or the case-insensitive name of an input or output
    ''' format; any other value makes Run throw.
    ''' </summary>
    Public Property OutputControl As String = ""
    ''' <summary>
    ''' Select a printer or the OutputFormat
    ''' </summary>
    Public Property OutputGroup As String = ""
    ''' <summary>
    ''' Get or set the number of copies 
    ''' </summary>
    Public Property Copies As Int16 = 1
    ''' <summary>
    ''' Filter action for defined pages only
    ''' </summary>
    Public Property Page As String = ""
    ''' <summary>
    ''' The name of the user who wants to proceed
    ''' </summary>
    Public Property User As String = ""
    ''' <summary>
    ''' Output for the IPrintDocument
    ''' </summary>
    ''' <remarks>
    ''' 2.0.1.8
    ''' *** No breaking ***
    ''' </remarks>
    Public Function Run(printDocument As IPrintDocument) As Boolean
        '設定
        GetOutputFormatForEchPage(printDocument)    'Zeitbedarf ca. 1ms pro Seite
        'Ausgabe
        For Each docPage As IPrintDocument.PrintDocumentPage In printDocument.Pages
            ' Page is compared with the page number's text, so "3" prints only page 3 and empty
            ' prints all pages. This is the same filter used when formats are assigned.
            If String.IsNullOrEmpty(Page) OrElse docPage.Page.ToString = Page Then
                printDocument.PrintPage(docPage)
            End If
        Next
        ' Finishing always returns True; failures come out as exceptions instead.
        Return True
    End Function
    ''' <summary>
    ''' 2.0.0.8
    ''' - Deprecated Function
    ''' - Only used for Compatibility with JP4
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Function GetOutputFormats() As List(Of OutputFormat)
        ' Always returns a new empty list.
        Return New List(Of OutputFormat)
    End Function

    Private Sub GetOutputFormatForEchPage(doc As IPrintDocument)
        If True = (OutputControl = "" Or OutputControl = Language.OutputControl_Alternative) Then
            ' On this branch OutputControl is either empty or the keyword, so a non-zero length
            ' means the keyword was given.
            Dim useAlternative As Boolean = OutputControl.Length > 0
            For Each docPage As IPrintDocument.PrintDocumentPage In doc.Pages
                If String.IsNullOrEmpty(Page) OrElse docPage.Page.ToString = Page Then
                    Dim [iF] As InputFormat = GetInputFormat(docPage)
                    If [iF] Is Nothing Then
                        Throw New Exception("Kein passendes Eingangsformat gefunden")
                    End If
                    docPage.OutputFormat = GetOutputFormat(User, OutputGroup, [iF], useAlternative)
                    ' A copy count of 0 becomes 1; other values pass through unchanged.
                    docPage.Copies = IIf(Copies = 0, 1, Copies)
                End If
            Next
        ElseIf True = _printConfiguratuion.InputFormats.Any(Function(ipf) ipf.Name.Equals(OutputControl, StringComparison.OrdinalIgnoreCase)) Then
            ' The first input format whose name matches wins, and page size is not measured;
            ' alternative mode stays off.
            Dim foundInputFormat = _printConfiguratuion.InputFormats.Find(Function(inf As InputFormat) inf.Name.Equals(OutputControl, StringComparison.OrdinalIgnoreCase))
            For Each docPage As IPrintDocument.PrintDocumentPage In doc.Pages
                If String.IsNullOrEmpty(Page) OrElse docPage.Page.ToString = Page Then
                    docPage.OutputFormat = GetOutputFormat(User, OutputGroup, foundInputFormat, False)
                    docPage.Copies = IIf(Copies = 0, 1, Copies)
                End If
            Next
        ElseIf True = _printConfiguratuion.OutputFormats.Any(Function(opf) opf.Name.Equals(OutputControl, StringComparison.OrdinalIgnoreCase)) Then
            ' The named output format is used as-is, so on this path User and OutputGroup are not
            ' looked up at all.
            Dim foundOutputFormat = _printConfiguratuion.OutputFormats.Find(Function(ouf As OutputFormat) ouf.Name.Equals(OutputControl, StringComparison.OrdinalIgnoreCase))
            For Each docPage As IPrintDocument.PrintDocumentPage In doc.Pages
                If String.IsNullOrEmpty(Page) OrElse docPage.Page.ToString = Page Then
                    docPage.OutputFormat = foundOutputFormat
                    docPage.Copies = IIf(Copies = 0, 1, Copies)
                End If
            Next
        Else
            Throw New Exception(String.Format(Language.Msg_ErrorOutputcontrol, OutputControl))

        End If

    End Sub

    ''' <summary>
    ''' Returns the first input format in list order whose inclusive width and height ranges both
    ''' contain the page, or Nothing. Example: a page 210 wide matches a format with MinWidth 200
    ''' and MaxWidth 220 before any later overlapping format.
    ''' </summary>
    Private Function GetInputFormat(docPage As IPrintDocument.PrintDocumentPage) As InputFormat

        For Each inputFormat As InputFormat In _printConfiguratuion.InputFormats
            If docPage.Width >= inputFormat.MinWidth AndAlso
                docPage.Width <= inputFormat.MaxWidth AndAlso
                docPage.Height >= inputFormat.MinHeight AndAlso
                docPage.Height <= inputFormat.MaxHeight Then
                Return inputFormat
            End If
        Next
        Return Nothing
    End Function

    Private Function GetOutputFormat(userName As String, outputGroupName As String, inputFormat As InputFormat, alternative As Boolean) As OutputFormat
        'Ausgabeformat wird aus Sicht des aktuellen Benutzers ermittelt
        Dim outputFormat As OutputFormat = Nothing
        ' The user name is matched case-sensitively here, unlike the other name lookups.
        Dim theUser As User = _printConfiguratuion.Users.Find(Function(finduser As User) finduser.Name.Equals(userName))
        If theUser Is Nothing Then Throw New Exception(String.Format(Language.Msg_UserNotFound, userName))
        Dim theGroup As Group = theUser.Group
        If theGroup Is Nothing Then Throw New Exception(String.Format(Language.Msg_UserHasNoGroup, userName))

        Dim theOutputGroup As OutputGroup
        ' A named output group overrides the standard output group of the user's group.
        If String.IsNullOrEmpty(outputGroupName) Then
            'OutputGroup ist nicht angegeben, der des Users wird verwendet
            theOutputGroup = theGroup.StandardOutputGroup
            If theOutputGroup Is Nothing Then Throw New Exception(String.Format(Language.Msg_GroupHasNoOutputGroup, theGroup.Name))
        Else
            theOutputGroup = _printConfiguratuion.OutputGroups.Find(Function(opg As OutputGroup) opg.Name.Equals(outputGroupName, StringComparison.OrdinalIgnoreCase))
            If theOutputGroup Is Nothing Then Throw New Exception(String.Format(Language.Msg_OutputGroupNotExists, outputGroupName))
        End If
        If alternative = False Then
            'Gibt es im OutputGroup eine Zuordnung InputFormat zu OutputFormat
            Dim outputAssignment As InputOutputFormat
            ' Reading Assignments prunes and fills the list first; a direct match needs a
            ' non-Nothing output.
            outputAssignment = theOutputGroup.Assignments.Find(Function(iof As InputOutputFormat) iof.OutputFormat IsNot Nothing AndAlso iof.InputFormat Is inputFormat)
            If Not outputAssignment Is Nothing Then
                outputFormat = outputAssignment.OutputFormat
            End If
        End If

        If outputFormat Is Nothing Then
            ' Alternative mode skips the direct mapping; otherwise AutomaticTypeConversion lets
            ' the group's alternative input format be tried when no direct mapping exists.
            If theOutputGroup.AutomaticTypeConversion OrElse alternative Then
                'Als Alternative den konvertiertes Format verwenden
                Dim ifAlternative As InputInputFormat = theGroup.Assignments.Find(Function(iif As InputInputFormat) iif.InputFormat Is inputFormat)
                If Not ifAlternative Is Nothing AndAlso ifAlternative.AlternativeInputFormat IsNot Nothing Then
                    Dim outputAlternative As InputOutputFormat = theOutputGroup.Assignments.Find(Function(iof As InputOutputFormat) iof.InputFormat Is ifAlternative.AlternativeInputFormat)
                    If Not outputAlternative.OutputFormat Is Nothing Then
                        outputFormat = outputAlternative.OutputFormat
                    End If
                End If
            End If
        End If

        ' As a last resort, picks among the assigned input formats that are strictly smaller in
        ' both MaxWidth and MaxHeight, taking the one with the largest MaxWidth. Example: for
        ' 300×400, candidates 200×300 and 250×350 give 250×350's output.
        If outputFormat Is Nothing Then
            'Keine Zuordnung gefunden, wähle das Ausgabeformat des nächstkleineren Eingangsformats
            Dim possibleOutputFormats = From iof As InputOutputFormat In theOutputGroup.Assignments
                                        Where Not iof.OutputFormat Is Nothing AndAlso
                                        iof.InputFormat.MaxWidth < inputFormat.MaxWidth AndAlso
                                        iof.InputFormat.MaxHeight < inputFormat.MaxHeight
                                        Order By iof.InputFormat.MaxWidth Descending
            If possibleOutputFormats.Count > 0 Then
                outputFormat = possibleOutputFormats.First.OutputFormat
            End If
        End If
        If outputFormat Is Nothing Then
            ' Raised only after the direct, alternative and smaller-format steps have all failed.
            Throw New Exception(String.Format(Language.Msg_NoOutputGroupFoundForInputFormat, theGroup.Name, inputFormat.Name))
        End If
        Return outputFormat
    End Function

End Class
