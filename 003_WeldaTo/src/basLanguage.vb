''' <summary>
''' Holds the resource keys ("L0001" and onward) that are looked up in the JBC_Language resource
''' manager to get localized UI text; clsNodeBridge, for example, passes
''' sLANGUAGE_TRIGGERSETTINGS_FOLDER_DELETED to GetString. These are Public variables rather than
''' constants, so assigning one at runtime changes the lookup for every caller. Key numbers do not
''' follow declaration order: L0050–L0054 are declared before L0032–L0037, and sLANGUAGE_OVERVIEW is
''' L0044 while its sub-entries use L0038–L0043. A new key must match a resource name in the
''' language files, though the lookup there ignores case.
''' </summary>
Module basLanguage
    '   Language definition
    Public sLANGUAGE_SQLSETTINGNAME As String = "L0001"
    Public sLANGUAGE_SQLSERVERNAME As String = "L0002"
    Public sLANGUAGE_SQLLOGINNAME As String = "L0003"
    Public sLANGUAGE_SQLPASSWORD As String = "L0004"
    Public sLANGUAGE_SQLDATABASE As String = "L0005"
    Public sLANGUAGE_TEST As String = "L0006"
    Public sLANGUAGE_OK As String = "L0007"
    Public sLANGUAGE_CANCEL As String = "L0008"

    Public sLANGUAGE_DATABASESETTINGS As String = "L0009"
    Public sLANGUAGE_TRIGGERSETTINGS As String = "L0010"
    Public sLANGUAGE_TRIGGERSETTINGS_GENERAL As String = "L0011"
    Public sLANGUAGE_TRIGGERSETTINGS_TRIGGERNAME As String = "L0012"
    Public sLANGUAGE_TRIGGERSETTINGS_JOBNAME As String = "L0013"
    Public sLANGUAGE_TRIGGERSETTINGS_TYPE As String = "L0014"
    Public sLANGUAGE_TRIGGERSETTINGS_WRITEMACHINENAME As String = "L0015"
    Public sLANGUAGE_TRIGGERSETTINGS_DATABASE As String = "L0016"
    Public sLANGUAGE_TRIGGERSETTINGS_SERVER As String = "L0017"

    Public sLANGUAGE_TRIGGERSETTINGS_FILES As String = "L0018"
    Public sLANGUAGE_TRIGGERSETTINGS_FOLDER As String = "L0019"
    Public sLANGUAGE_TRIGGERSETTINGS_FILEEXTENSIONS As String = "L0020"

    Public sLANGUAGE_TRIGGERSETTINGS_MENU As String = "L0021"
    Public sLANGUAGE_TRIGGERSETTINGS_MENUNAME As String = "L0022"

    Public sLANGUAGE_TRIGGERSETTINGS_PERMISSIONS As String = "L0023"
    Public sLANGUAGE_TRIGGERSETTINGS_GROUPS As String = "L0024"
    Public sLANGUAGE_TRIGGERSETTINGS_USERS As String = "L0025"

    Public sLANGUAGE_TRIGGERSETTINGS_TRANSITIONS As String = "L0026"
    Public sLANGUAGE_TRIGGERSETTINGS_WORKFLOW As String = "L0027"
    Public sLANGUAGE_TRIGGERSETTINGS_SOURCESTATE As String = "L0028"
    Public sLANGUAGE_TRIGGERSETTINGS_DESTINATIONSTATE As String = "L0029"
    Public sLANGUAGE_TRIGGERSETTINGS_ADD As String = "L0030"
    Public sLANGUAGE_TRIGGERSETTINGS_DELETE As String = "L0031"

    Public sLANGUAGE_TRIGGERSETTINGS_FOLDER_DELETED As String = "L0050"
    Public sLANGUAGE_TRIGGERSETTINGS_SELECTFOLDER As String = "L0051"

    Public sLANGUAGE_TRIGGERSETTINGS_SOURCEWORKFLOW As String = "L0052"
    Public sLANGUAGE_TRIGGERSETTINGS_TARGETWORKFLOW As String = "L0053"
    Public sLANGUAGE_TRIGGERSETTINGS_PRIORITY As String = "L0054"

    Public sLANGUAGE_TRIGGERTYPE_INACTIVE As String = "L0032"
    Public sLANGUAGE_TRIGGERTYPE_ADD As String = "L0033"
    Public sLANGUAGE_TRIGGERTYPE_WORKFLOW As String = "L0034"
    Public sLANGUAGE_TRIGGERTYPE_CHECKIN As String = "L0035"
    Public sLANGUAGE_TRIGGERTYPE_BUTTON As String = "L0036"
    Public sLANGUAGE_TRIGGERTYPE_MENU As String = "L0037"


    Public sLANGUAGE_OVERVIEW As String = "L0044"
    Public sLANGUAGE_OVERVIEW_TRIGGER As String = "L0038"
    Public sLANGUAGE_OVERVIEW_DATABASES As String = "L0039"

    Public sLANGUAGE_OVERVIEW_NEW As String = "L0040"
    Public sLANGUAGE_OVERVIEW_EDIT As String = "L0041"
    Public sLANGUAGE_OVERVIEW_DELETE As String = "L0042"
    Public sLANGUAGE_OVERVIEW_SAVE As String = "L0043"

    Public sLANGUAGE_MESSAGE_CONNECTIONTEST_FAILURE As String = "L0045"
    Public sLANGUAGE_MESSAGE_CONNECTIONTEST_SUCCESSFULL As String = "L0046"
    Public sLANGUAGE_MESSAGE_DATABASEDEFINITION_INUSE As String = "L0047"
    Public sLANGUAGE_MESSAGE_TRIGGER_DELETE As String = "L0048"
    Public sLANGUAGE_MESSAGE_DATABASEDEFINITION_DELETE As String = "L0049"

End Module
