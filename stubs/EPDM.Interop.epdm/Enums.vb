' Stand-in for the enumerations of the PDM vault client's automation library (EPDM.Interop.epdm):
' the members its callers name, and the number they cast (EdmSearchToken 3).
Namespace EPDM.Interop.epdm

    Public Enum EdmObjectType
        EdmObject_File = 1
        EdmObject_Folder = 2
        EdmObject_Bom = 3
        EdmObject_State = 4
        EdmObject_Workflow = 5
    End Enum

    Public Enum EdmUtility
        EdmUtil_BatchUpdate = 2
        EdmUtil_UserMgr = 3
        EdmUtil_VariableMgr = 9
        EdmUtil_Search = 10
        EdmUtil_AddCustomRefs = 11
        EdmUtil_BatchDelete = 12
        EdmUtil_ClearLocalCache = 13
        EdmUtil_SerNoGen = 14
        EdmUtil_WorkflowMgr = 15
    End Enum

    ''' <summary>Search conditions; the callers cast numbers, 3 is the file name expression.</summary>
    Public Enum EdmSearchToken
        EdmSTok_Name = 3
    End Enum

    ''' <summary>1 marks a document, the entries the callers copy and list.</summary>
    Public Enum EdmFileType
        EdmFileType_Document = 1
    End Enum

    Public Enum EdmBomFlag
        EdmBf_AsBuilt = 1
    End Enum

    ''' <summary>Flags of a batch variable write; 1 writes the value into every configuration.</summary>
    Public Enum EdmBatchFlags
        EdmBatch_Nothing = 0
        EdmBatch_AllConfigs = 1
    End Enum

    ''' <summary>What a BOM column shows: a card variable of the row's file, or the file name.</summary>
    Public Enum EdmBomColumnType
        EdmBomCol_Variable = 0
        EdmBomCol_FileName = 1
    End Enum

End Namespace
