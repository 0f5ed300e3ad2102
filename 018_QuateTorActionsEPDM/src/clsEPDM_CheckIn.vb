' Checks in a file that the current user holds locked, as a workflow action. Run gets the vault
' from the context variable named by EPDM and maps the resolved path in ID to a file object. Only
' when that file is locked does it check that the lock belongs to the logged-in user and to this
' computer, then unlock the file with the resolved comment. The unlock flag value depends on
' VersionOverwrite, and the overwrite branch also requires a vault version of at least 17. A file
' object that comes back as Nothing, or a file that is not locked, leaves the action doing
' nothing, and errors surface as ApplicationException messages.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports System

<Action("{181A2F0F-75AD-4B72-9686-86579C81E5DF}", Name:="EPDM_CheckIn", Title:="FILE_CHECKIN_TITLE", Description:="FILE_CHECKIN_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_CheckIn
    Implements IAction

    ' --------------------------------------------------------------------------
    ' Enumerations
    ' --------------------------------------------------------------------------

    ' --------------------------------------------------------------------------
    ' Member variables
    ' --------------------------------------------------------------------------

    ' --------------------------------------------------------------------------
    ' Constructor
    ' --------------------------------------------------------------------------
    Public Sub New()
        EPDM = "PDMP"
        ID = String.Empty
        ' Off by default, so the normal check-in branch is taken.
        VersionOverwrite = False
        Comment = String.Empty
    End Sub

    ' --------------------------------------------------------------------------
    ' Class properties
    ' --------------------------------------------------------------------------

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_CHECKIN_FILEPATH_TITLE")>
    <Description("FILE_CHECKIN_FILEPATH_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property ID As String

    ''' <summary>
    ''' This is a required Boolean, yet Run still passes it through the context's Resolve before
    ''' use.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_CHECKIN_VERSION_OVERWRITE")>
    <Description("FILE_CHECKIN_VERSION_OVERWRITE_DESCRIPTION")>
    <DefaultValue(False)>
    <PropertyOrder(2)>
    <Required>
    Public Property VersionOverwrite As Boolean

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_CHECKIN_COMMENT_TITLE")>
    <Description("FILE_CHECKIN_COMMENT_DESCRIPTION")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property Comment As String

    ' --------------------------------------------------------------------------
    ' Run() method
    ' --------------------------------------------------------------------------
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Try
            '-------------------------
            ' Check EPDM configuration
            '-------------------------
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            Dim EdmVault As EdmVault5 = context.Variable.Get(EPDM)
            If EdmVault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            '-------------------------
            ' Get requested items
            '-------------------------
            Dim fileObjID As Long = 0
            Dim folderObjID As Long = 0
            ' The Boolean result of the lookup is not examined; a bad path shows up only when
            ' GetObject fails or returns Nothing.
            GetIDsFromPath(context.Variable.Resolve(ID), EdmVault, fileObjID, folderObjID)

            '-------------------------
            ' Validate Input
            '-------------------------
            Dim EdmFile As IEdmFile5
            ' Any error while fetching the file object is reported as an invalid path, and the
            ' underlying message is dropped.
            Try
                EdmFile = EdmVault.GetObject(EdmObjectType.EdmObject_File, fileObjID)
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
            End Try

            ' The resolved value is written back into the property itself, and that stored value
            ' is what the branch below reads.
            VersionOverwrite = context.Variable.Resolve(VersionOverwrite)


            '-------------------------
            ' Check in working copy as newest version
            '-------------------------
            If EdmFile IsNot Nothing Then
                ' An unlocked file falls through without error, so checking in a file that is not
                ' checked out does nothing.
                If EdmFile.IsLocked Then
                    'Check for user rights
                    ' Check if file is locked from current user
                    Dim EdmUserMgr As IEdmUserMgr7 = EdmVault.CreateUtility(EdmUtility.EdmUtil_UserMgr)
                    ' The lock owner is compared by user ID with the user of the vault session;
                    ' after this, the lock's computer name must also equal this machine's name
                    ' exactly.
                    If EdmFile.LockedByUserID <> EdmUserMgr.GetLoggedInUser.ID Then
                        Throw New ApplicationException(My.Resources.Language.FILE_CHECKIN_MESSAGE_LOGGED_BY_DIFFERENT_USER)
                    End If

                    ' Check if file is locked on current machine
                    If EdmFile.LockedOnComputer <> My.Computer.Name Then
                        ' Reached when the lock was taken on another computer, even if it was
                        ' taken by the same user.
                        Throw New ApplicationException(My.Resources.Language.FILE_CHECKIN_MESSAGE_LOGGED_ON_DIFFERENT_HOST)
                    End If

                    If VersionOverwrite = True Then
                        Dim Version As Long
                        Dim Revision As Long
                        ' GetVersion fills Version and Revision for the vault; a version below 17
                        ' cannot take the overwrite branch.
                        EdmVault.GetVersion(Version, Revision)
                        If Version < 17 Then Throw New ApplicationException(My.Resources.Language.Global_EPDM_DefaultValue_VERSION_NOT_MET)

                        ' This branch uses a different flag value from the normal branch below;
                        ' the comment text is resolved from the context at call time.
                        EdmFile.UnlockFile(0, context.Variable.Resolve(Comment), 104, Nothing)
                    Else
                        ' Normal check-in, with its own flag value and the same resolved comment.
                        EdmFile.UnlockFile(0, context.Variable.Resolve(Comment), 40, Nothing)
                    End If

                End If
            End If

        Catch ex As Exception
            ' Only the message of the original error reaches the caller.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
