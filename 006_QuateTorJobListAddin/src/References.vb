' Gathers the documents that EpdmLib returns for each added file and turns them into rows with the
' JobList_Files layout. JobFileList rebuilds the table from scratch on every read. When
' ConsolidateFiles is set, a document whose folder, file and version already have a row is merged
' into that row instead of adding a second one.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports QuateTor.JobList.Lib
Imports EPDM.Interop.epdm

Public Class References
    Private ReadOnly _epdmLib As EpdmLib
    Private ReadOnly _documents As List(Of Document)
    ''' <summary>
    ''' Rebuilt on each read of JobFileList; the field only keeps the latest result.
    ''' </summary>
    Private _jobFileList As DataTable

    Public Sub New(epdmlib As EpdmLib)
        _documents = New List(Of Document)
        _epdmLib = epdmlib
    End Sub

    Public ReadOnly Property JobFileList As DataTable
        Get
            ' Clone copies only the schema; Clear makes sure no rows carry over.
            _jobFileList = _epdmLib.JobListFilesTable.Clone
            _jobFileList.Rows.Clear()
            For Each oDoc As Document In _documents
                Dim foundRow As DataRow = Nothing
                Dim dataRowExists As Boolean = False
                If _epdmLib.ConsolidateFiles Then
                    ' A match needs the same FolderID, FileID and FileVersion, each compared as a
                    ' quoted string in the filter.
                    foundRow = _jobFileList.Select("FolderID = '" & oDoc.FolderId.ToString & "' AND FileID = '" & oDoc.Id.ToString & "' AND FileVersion = '" & oDoc.Version.ToString & "'").FirstOrDefault()
                    dataRowExists = (foundRow IsNot Nothing)

                    For Each property2Column As PropertyToColumn In JobList.PropertiesToColumns
                        Dim columnName = property2Column.ColumnName
                        Dim propertyName = property2Column.Property
                        If property2Column.Origin = PropertyToColumn.OriginEnum.Calculated Then
                            ' Calculated columns are blanked in the document's variables while
                            ' consolidating, whether or not a row matched.
                            oDoc.Variables(columnName) = Nothing
                        Else

                            If dataRowExists Then 'oder Wert hochzählen:   
                                If property2Column.Origin = PropertyToColumn.OriginEnum.Standard OrElse property2Column.Origin = PropertyToColumn.OriginEnum.StandardCalculated Then
                                    ' Only QuantityReferences is summed into the existing row. For
                                    ' example, 2 in the row and 3 in the document give 5, while a
                                    ' total of 0 clears the cell. Other standard columns keep the
                                    ' first row's values.
                                    If propertyName.Equals("<QuantityReferences>", System.StringComparison.OrdinalIgnoreCase) Then 'Besonderheit

                                        Dim iSummand As Integer = 0


                                        If IsNumeric(foundRow(columnName)) Then
                                            iSummand = iSummand + CInt(foundRow(columnName))
                                        End If
                                        If IsNumeric(oDoc.Variables(columnName)) Then
                                            iSummand = iSummand + CInt(oDoc.Variables(columnName))
                                        End If
                                        If iSummand = 0 Then
                                            foundRow(columnName) = Nothing
                                        Else
                                            foundRow(columnName) = iSummand
                                        End If

                                    Else
                                        'nichts zu machen:
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                If Not dataRowExists Then
                    ' New rows take the document's values by position, so Variables must follow
                    ' the table's column order.
                    _jobFileList.Rows.Add(oDoc.Variables.ItemArray)
                End If

            Next
            Return _jobFileList
        End Get
    End Property


    Public Sub AddDocumentWithReferences(filePath As String)
        ' Appends every document EpdmLib returns for the file. Duplicates are kept here and merged
        ' only in JobFileList when ConsolidateFiles is set.
        _documents.AddRange(_epdmLib.AddDocumentToSelection(filePath))
    End Sub

End Class
