' Helpers that read values from a list of MetaDataParentChild items, each pairing a metadata row
' (md) with a parent-child row (pc), linked by DpsGuid, DpsGuidParent and DpsGuidChild.
' GetValueByParameter chooses which row to read from the parameter: the parent found by
' GetParentRow, the first child found by GetChildRows, or the item itself. It then reads the named
' field, formats it with GetFormatedValue, and falls back to the parameter's default value or an
' empty string. TeileSort is a separate comparer that orders items by the dotted position number
' in their parent-child row.
Imports System.Data
Imports System.Globalization
Imports QuateTor.Actions.SWOOD.ERP.StdXml
Imports QuateTor.Interfaces


Friend Class StdPost
    ''' <summary>
    ''' Comparer for sorting items by the PositionAusgabe field; _erp is its only state and supplies
    ''' that column's name.
    ''' </summary>
    Friend Class TeileSort
        Implements IComparer(Of ERP.StdXml.MetaDataParentChild)

        Private ReadOnly _erp As ERP.IStdXml
        Public Sub New(ByVal erp As ERP.IStdXml)
            _erp = erp
        End Sub

        ''' <summary>
        ''' Nothing sorts before any item. Otherwise both positions are normalized by
        ''' ToComparableString and compared with String.CompareTo, so "2" (00002) sorts before "11"
        ''' (00011) instead of after it.
        ''' </summary>
        Public Function Compare(x As MetaDataParentChild, y As MetaDataParentChild) As Integer Implements IComparer(Of MetaDataParentChild).Compare
            'Positionsnummer mit dot als Separator : z.B. 11.10.2.
            'Da es keine einfache Sortierung von string-Zahlen-Kombinationen gibt
            Dim result As Integer

            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is Nothing and y is Nothing, they're
                    ' equal.
                    result = 0
                Else
                    ' If x is Nothing and y is not Nothing, y
                    ' is greater.
                    result = -1
                End If
            Else
                ' If x is not Nothing...
                '
                If y Is Nothing Then
                    ' ...and y is Nothing, x is greater.
                    result = 1
                Else
                    ' ...and y is not Nothing, compare the
                    ' Parent values.
                    result = ToComparableString(CStr(x.pc(_erp.ParentChild.PositionAusgabe.Field))).CompareTo(ToComparableString(CStr(y.pc(_erp.ParentChild.PositionAusgabe.Field))))
                End If
            End If

            Return result

        End Function

        ''' <summary>
        ''' Splits on dots and, inside each segment, left-pads every run of digits to five zeros
        ''' while keeping other characters, e.g. "11.10.2" becomes "00011.00010.00002" and "3a"
        ''' becomes "00003a". PadLeft does not shorten, so runs longer than five digits stay as they
        ''' are.
        ''' </summary>
        Private Function ToComparableString(input As String) As String
            Dim hp = input.Split("."c)
            Return String.Join(".", hp.Select(Function(txt As String)
                                                  Dim fixed As String = ""
                                                  Dim temp As String = ""
                                                  For Each zeichen In txt
                                                      Select Case zeichen
                                                          Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                                              temp += zeichen
                                                          Case Else
                                                              ' A non-digit ends the current digit run, so the
                                                              ' pending run is padded and appended before the
                                                              ' character itself.
                                                              If (Not String.IsNullOrEmpty(temp)) Then
                                                                  fixed += temp.PadLeft(5, "0")
                                                                  temp = ""
                                                              End If
                                                              fixed += zeichen
                                                      End Select
                                                  Next
                                                  ' Flushes a digit run that reaches the end of the
                                                  ' segment, which is the usual case for plain
                                                  ' numbers.
                                                  If (Not String.IsNullOrEmpty(temp)) Then
                                                      fixed += temp.PadLeft(5, "0")
                                                  End If
                                                  Return fixed
                                              End Function))
        End Function
    End Class

    ''' <summary>
    ''' Returns the direct children of mdpc, meaning items whose DpsGuidParent equals
    ''' mdpc.DpsGuidChild, whose metadata line type matches ignoring case and, when zeilentypId is
    ''' True, whose line type id also matches. List order is kept.
    ''' </summary>
    Friend Shared Function GetChildRows(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild),
                                        ByVal mdpc As ERP.StdXml.MetaDataParentChild,
                                        ByVal zeilentyp As ERP.IXmlType,
                                        ByVal erp As ERP.IStdXml,
                                        ByVal zeilentypId As Boolean) As List(Of ERP.StdXml.MetaDataParentChild)

        Return (From item In mdpcList
                Where item.md(erp.MetaData.Zeilentyp.Field).ToString.Equals(zeilentyp.Zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso
                    (Not zeilentypId OrElse item.md(erp.MetaData.ZeilentypId.Field).ToString.Equals(zeilentyp.ZeilentypId, StringComparison.OrdinalIgnoreCase)) AndAlso
                    item.DpsGuidParent.Equals(mdpc.DpsGuidChild)
                Select item).ToList
    End Function

    ''' <summary>
    ''' Returns the first item whose DpsGuid equals mdpc.DpsGuidParent, or Nothing when mdpc has no
    ''' parent in the list.
    ''' </summary>
    Friend Shared Function GetParentRow(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild),
                                        ByVal mdpc As ERP.StdXml.MetaDataParentChild) As ERP.StdXml.MetaDataParentChild

        Return (From item In mdpcList
                Where item.DpsGuid.Equals(mdpc.DpsGuidParent)
                Select item).FirstOrDefault
    End Function

    'Ermittlet dem Wert:
    'Aus MetaData oder ParentChild
    'bei Parent oder one or no child
    Friend Shared Function GetValueByParameter(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild),
                                               ByVal mdpc As ERP.StdXml.MetaDataParentChild,
                                               ByVal para As ERP.IXmlParameter,
                                               ByVal erp As ERP.IStdXml,
                                               Optional ByVal mdpcMain As ERP.StdXml.MetaDataParentChild = Nothing,
                                               Optional ByVal zeilentypId As Boolean = True) As String

        ' Child lookups use mdpcMain, while the parent lookup and the item's own rows use mdpc.
        ' Callers can therefore search the children of a different item.
        If mdpcMain Is Nothing Then mdpcMain = mdpc 'Required for Parents. 

        Dim result As String

        ' A parameter without both Table and Field never reads a row and goes straight to the
        ' default value.
        If Not String.IsNullOrEmpty(para.Table) AndAlso Not String.IsNullOrEmpty(para.Field) Then
            Dim tempRow As DataRow = Nothing

            If Not String.IsNullOrEmpty(para.TypeName) Then
                ' "PARENT" is matched case-sensitively. Any other non-empty TypeName is treated as
                ' a child line type through XmlType(para).
                If para.TypeName.Equals("PARENT") Then
                    Dim parRow As ERP.StdXml.MetaDataParentChild = GetParentRow(mdpcList, mdpc)
                    If parRow IsNot Nothing Then
                        ' Table names are compared in lower case. Any name other than metadata or
                        ' parentchild leaves tempRow as Nothing, which leads to the default.
                        Select Case para.Table.ToLower
                            Case "metadata" : tempRow = parRow.md
                            Case "parentchild" : tempRow = parRow.pc
                        End Select
                    End If
                Else
                    Dim childRows As List(Of ERP.StdXml.MetaDataParentChild) = GetChildRows(mdpcList, mdpcMain, New ERP.StdXml.XmlType(para), erp, zeilentypId)
                    ' Only the first matching child is read, even when several match.
                    If childRows IsNot Nothing AndAlso childRows.Count > 0 Then
                        Select Case para.Table.ToLower
                            Case "metadata" : tempRow = childRows.First.md
                            Case "parentchild" : tempRow = childRows.First.pc
                        End Select
                    End If
                End If
            Else
                Select Case para.Table.ToLower
                    Case "metadata" : tempRow = mdpc.md
                    Case "parentchild" : tempRow = mdpc.pc
                End Select
            End If

            ' A missing column or an empty value falls through to the default, just like a missing
            ' row.
            If tempRow IsNot Nothing AndAlso tempRow.Table.Columns.Contains(para.Field) AndAlso Not String.IsNullOrEmpty(tempRow.Item(para.Field).ToString) Then
                Dim value As String = tempRow.Item(para.Field).ToString

                result = GetFormatedValue(value, para)
                Return result
            End If
        End If

        ' An empty Defaultvalue gives String.Empty, so the function never returns Nothing.
        If Not String.IsNullOrEmpty(para.Defaultvalue) Then
            result = para.Defaultvalue
            Return result
        Else
            result = String.Empty
            Return result
        End If
    End Function

    ''' <summary>
    ''' Formats value with the composite format "{0:" &amp; Format &amp; "}". Without a Format,
    ''' value is returned unchanged.
    ''' </summary>
    Public Shared Function GetFormatedValue(ByVal value As String, ByVal para As ERP.IXmlParameter) As String
        If Not String.IsNullOrEmpty(para.Format) Then
            Dim formatString As String = "{0:" & para.Format & "}"

            'Die Daten, welche aus MD und PC kommen, sind immer String: CStr(value)
            Dim strValue As String = CStr(value)
            Dim objValue As Object
            Dim dateValue As Date
            Dim decValue As Decimal

            ' The order of the checks matters. A plain decimal with a dot is tried first, then a
            ' date with the current culture, then de-DE, then en-US, and only then a number.
            Select Case True
                ' Only a sign and a decimal point are allowed here, so "12.50" becomes the decimal
                ' 12.50. A value with a comma or a thousands separator fails this check and moves
                ' on to the date checks.
                Case Decimal.TryParse(strValue, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, decValue)
                    objValue = decValue
                Case IsDate(strValue)
                    objValue = CDate(strValue)
                Case Date.TryParse(strValue, New CultureInfo("de-DE"), DateTimeStyles.None, dateValue)
                    objValue = dateValue
                Case Date.TryParse(strValue, New CultureInfo("en-US"), DateTimeStyles.None, dateValue)
                    objValue = dateValue
                Case IsNumeric(strValue)
                    objValue = CDec(strValue)
                ' NumberStyles.None accepts only plain digits, with no sign or separators.
                Case Decimal.TryParse(strValue, NumberStyles.None, New CultureInfo("de-DE"), decValue)
                    objValue = decValue
                Case Decimal.TryParse(strValue, NumberStyles.None, New CultureInfo("en-US"), decValue)
                    objValue = decValue
                Case Else
                    ' The value is formatted as text when none of the checks succeeds.
                    objValue = strValue
            End Select

            ' An invalid format string for the chosen type raises FormatException, which is
            ' wrapped with the raw value and format in the message.
            Try
                Return String.Format(formatString, objValue)
            Catch ex As Exception
                Throw New ApplicationException(String.Format(My.Resources.Language.StdPost_Msg_FormatError, value, para.Format), ex)
            End Try
        End If

        Return value
    End Function

End Class
