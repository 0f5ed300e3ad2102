' Copies the documents referenced by a vault file into one local folder and turns vault paths into
' file and folder IDs. CopyTreeToTargetFolder walks the reference tree depth-first, so every level
' ends up side by side in the same target folder. GetIDsFromPath first makes a relative path
' absolute, then tries up to three folder lookups and returns on the first hit, reporting failure
' as False rather than throwing.
Imports System.IO
Imports EPDM.Interop.epdm

Module basFunction

    Public Sub CopyTreeToTargetFolder(oParentRef As IEdmReference5, sTargetFolder As String, fOverwriteFiles As Boolean, fRemoveWriteProtection As Boolean)

        Dim objRef As IEdmReference5 = Nothing

        Try

            If sTargetFolder.EndsWith("\") = False Then
                sTargetFolder &= "\"
            End If

            ' Children are enumerated for the parent's current version within its folder, and
            ' GetNextChild advances the position until IsNull ends the loop.
            Dim posBugWorkaround As IEdmPos5 = oParentRef.GetFirstChildPosition(oParentRef.Folder.Name, False, True, oParentRef.File.CurrentVersion)

            Do While posBugWorkaround.IsNull = False

                objRef = oParentRef.GetNextChild(posBugWorkaround)

                ' Only document children are copied and descended into; any other file type is
                ' skipped together with everything below it.
                If CType(objRef.File, IEdmFile8).FileType = EdmFileType.EdmFileType_Document Then
                    ' Files are copied by name alone, so equally named files from different
                    ' branches collide, and without overwrite the second copy throws and stops the
                    ' whole walk.
                    File.Copy(objRef.FoundPath, sTargetFolder & objRef.File.Name, fOverwriteFiles)

                    If fRemoveWriteProtection = True Then
                        Dim myfi As New IO.FileInfo(sTargetFolder & objRef.File.Name)
                        myfi.IsReadOnly = False
                    End If

                    CopyTreeToTargetFolder(objRef, sTargetFolder, fOverwriteFiles, fRemoveWriteProtection)

                End If
            Loop

        Catch ex As Exception
            ' The message names the lock path of the child being processed when the error
            ' occurred, and the original exception is kept as the inner one.
            Throw New ApplicationException("Failed to copy: " & If(objRef Is Nothing, String.Empty, objRef.LockPath), ex)
        End Try

    End Sub

#Region "IDs Functions"

    ''' <summary>
    ''' A path without an extension counts as a folder and leaves fileId untouched. Every successful
    ''' return sets folderId.
    ''' </summary>
    Public Function GetIDsFromPath(path As String, edmVault As IEdmVault11, ByRef fileId As Long, Optional ByRef folderId As Long = 0) As Boolean

        Dim fld As IEdmFolder5
        Dim parts As String()
        Dim j As Long = 0
        Dim returnValue As Boolean = False

        Try

            path = GetFullPathFromRelativeVaultPath(path, edmVault)

            Dim tempPath As String
            Dim pathIsLinkedtoFolder As Boolean

            If IO.Path.GetExtension(path) = String.Empty Then
                If path.Reverse().ToString().Substring(1) = "\" Then
                    tempPath = IO.Path.GetDirectoryName(path)
                Else
                    tempPath = IO.Path.GetDirectoryName(path & "\")
                End If

                pathIsLinkedtoFolder = True
            Else
                tempPath = IO.Path.GetDirectoryName(path)
                pathIsLinkedtoFolder = False
            End If

            fld = edmVault.GetFolderFromPath(tempPath)

            If Not fld Is Nothing Then

                If Not pathIsLinkedtoFolder Then
                    fileId = fld.GetFile(IO.Path.GetFileName(path)).ID
                End If

                folderId = fld.ID
                Return True

            End If

            ' The second try swaps the drive prefix for the vault root's. For example, with a root
            ' of C:\Vault, the path D:\Vault\Proj becomes C:\Vault\Proj.
            fld = edmVault.GetFolderFromPath(edmVault.RootFolderPath.Substring(0, 2) & tempPath.Substring(2))

            If Not fld Is Nothing Then

                If Not pathIsLinkedtoFolder Then
                    fileId = fld.GetFile(IO.Path.GetFileName(path)).ID
                End If

                folderId = fld.ID
                Return True

            End If

            parts = tempPath.Split("\")

            For Each part In parts

                ' j is incremented before the match test, so it already indexes the segment after
                ' the vault name. For X:\Share\Vault\Proj, j is 3 at Vault, and only parts(3) =
                ' Proj is appended to the root.
                j += 1

                If part.ToUpper = edmVault.Name.ToUpper Then

                    Dim newPath As String = edmVault.RootFolderPath

                    For i As Integer = j To parts.Length - 1
                        newPath &= "\" & parts(i)
                    Next

                    fld = edmVault.GetFolderFromPath(newPath)

                    If Not fld Is Nothing Then

                        If Not pathIsLinkedtoFolder Then
                            fileId = fld.GetFile(IO.Path.GetFileName(path)).ID
                        End If

                        folderId = fld.ID
                        Return True

                    End If

                End If

            Next

            ' Reaching this line means none of the three lookups found a folder. An exception,
            ' such as GetFile finding nothing in a found folder, ends at returnValue, which stays
            ' False.
            Return False

        Catch ex As Exception
        End Try

        Return returnValue

    End Function

    Function GetFullPathFromRelativeVaultPath(path As String, vault As IEdmVault11) As String

        Dim returnValue As String = path

        ' A root length of 0 (Proj\a.txt) or 1 (\Proj\a.txt) marks a vault-relative path; paths
        ' with a drive or UNC root are returned unchanged.
        If IO.Path.GetPathRoot(returnValue).Length <= 1 Then

            ' Path.Combine ignores its first argument when the second starts with a separator, so
            ' the leading separator must be removed.
            If returnValue.StartsWith("\") = True Then
                returnValue = returnValue.Substring(1)
            End If

            returnValue = IO.Path.Combine(vault.RootFolderPath, returnValue)

        End If

        Return returnValue

    End Function


#End Region

End Module
