' Searches the vault for files by name and returns the hits as a DataTable. Run gets the vault
' object from the variable named in EPDM, resolves and trims FileName, builds an empty table with
' fixed columns, and sets up a search that starts at the root folder. The name is passed to the
' search unchanged if it contains any search operator text; otherwise it is prefixed with '='.
' Each hit becomes one row, and the table and its row count go to the variables named by Files and
' Count when those names are non-empty.
Imports System.ComponentModel
Imports EPDM.Interop
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces
Imports System.Data

<Action("{0A99EFAD-C594-40D4-A07E-FD6E43B39471}",
        Name:="SearchFiles",
        Title:="SearchFiles_Title",
        Description:="SearchFiles_Description",
        Category:="Global_Category_File",
        Position:=21,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class SearchFiles
    Implements QuateTor.Interfaces.IAction

    '' Standardparameter
#Region "Parameter"
    Private _EPDM As String = My.Resources.Language.Global_EPDM_DefaultValue
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_EPDM_Title")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property EPDM As String
        Get
            Return _EPDM
        End Get
        Set(ByVal value As String)
            _EPDM = value
        End Set
    End Property

    Private _FileName As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("SearchFiles_FileName_Title")>
    <Description("SearchFiles_FileName_Description")>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property

    ''' <summary>
    ''' Files defaults to a preset variable name, so the table is written even if this field is
    ''' never edited; Count defaults to empty and is then skipped.
    ''' </summary>
    Private _Files As String = "Ergebnistabelle"
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("SearchFiles_Files_Title")>
    <Description("SearchFiles_Files_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property Files As String
        Get
            Return _Files
        End Get
        Set(ByVal value As String)
            _Files = value
        End Set
    End Property

    Private _Count As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("SearchFiles_Count_Title")>
    <Description("SearchFiles_Count_Description")>
    <PropertyOrder(2)>
    <Variable(True)>
    Public Property Count As String
        Get
            Return _Count
        End Get
        Set(ByVal value As String)
            _Count = value
        End Set
    End Property
#End Region

#Region "IAction Implementation"
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try
            'Parameter prüfen
            If String.IsNullOrEmpty(EPDM) Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            'Mit der EPDM arbeiten
            Dim vault As EdmVault5 = context.Variable.Get(EPDM)
            If vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            '' Action-Code
            Dim sFileName As String = context.Variable.Resolve(FileName).Trim
            ' Trimming happens before the empty check, so a name made only of spaces is rejected
            ' as well.
            If String.IsNullOrEmpty(sFileName) Then Throw New System.ApplicationException(My.Resources.Language.SearchFiles_Msg_FileNameMustNotBeEmpty)

            ' Column order matters: Rows.Add below passes values by position, so adding, removing
            ' or reordering a column here must be mirrored in that call.
            Dim dtResult As New DataTable
            Dim dcID As DataColumn = dtResult.Columns.Add("FileID", GetType(Integer))
            Dim dcPath As DataColumn = dtResult.Columns.Add("Path", GetType(String))
            ' This column is typed String, so ParentFolderID is stored as text while FileID stays
            ' an Integer.
            Dim dcFolderID As DataColumn = dtResult.Columns.Add("FolerID", GetType(String))
            Dim dcVersion As DataColumn = dtResult.Columns.Add("Version", GetType(Integer))
            Dim dcFileDate As DataColumn = dtResult.Columns.Add("FileDate", GetType(Date))
            Dim dcLocked As DataColumn = dtResult.Columns.Add("Locked", GetType(Boolean))
            Dim dcLockedByUser As DataColumn = dtResult.Columns.Add("LockedByUser", GetType(String))
            Dim dcLockedOnComputer As DataColumn = dtResult.Columns.Add("LockedOnComputer", GetType(String))
            Dim dcLockedPath As DataColumn = dtResult.Columns.Add("LockPath", GetType(String))

            Dim oSearch As IEdmSearch9 = CObj(vault).CreateSearch2
            ' The search begins at the vault's root folder; the tokens set below control how it
            ' runs from there.
            oSearch.StartFolderID = vault.RootFolderID
            oSearch.SetToken(CType(31, EdmSearchToken), True)
            oSearch.SetToken(CType(32, EdmSearchToken), False)
            oSearch.SetToken(CType(41, EdmSearchToken), False)
            oSearch.SetToken(CType(2, EdmSearchToken), False)
            oSearch.SetToken(CType(1, EdmSearchToken), True)
            oSearch.SetToken(CType(6, EdmSearchToken), True)
            oSearch.SetToken(CType(7, EdmSearchToken), True)

            ' Any of these substrings, including the quote character from Chr(34) and the
            ' space-padded AND and OR, marks the text as an already formed search expression. For
            ' example, A100*.txt contains '*' and is passed as is, while A100.txt becomes
            ' =A100.txt. Contains is case-sensitive, so a lowercase ' and ' does not count.
            Dim lSearchOperators = New List(Of String) From {"=", ">", "<", "!", "&", "|", " AND ", " OR ", "(", ")", Chr(34), "*", "?"}
            If StringContains(sFileName, lSearchOperators) Then
                oSearch.SetToken(CType(3, EdmSearchToken), $"{sFileName}")
            Else
                oSearch.SetToken(CType(3, EdmSearchToken), $"={sFileName}")
            End If

            ' Hits are pulled one at a time; the loop ends when GetNextResult returns Nothing, and
            ' a search with no hits leaves the table empty.
            Dim oResult As IEdmSearchResult5 = oSearch.GetFirstResult()
            While Not oResult Is Nothing
                dtResult.NewRow()
                ' Locked is derived rather than read: it is True exactly when LockedByUserName is
                ' non-empty.
                dtResult.Rows.Add(oResult.ID, oResult.Path, oResult.ParentFolderID, oResult.Version, oResult.FileDate, Not String.IsNullOrEmpty(oResult.LockedByUserName), oResult.LockedByUserName, oResult.LockedOnComputer, oResult.LockPath)
                oResult = oSearch.GetNextResult()
            End While
            ' AcceptChanges marks the added rows as unchanged, so the table is handed on with no
            ' pending row state.
            dtResult.AcceptChanges()

            ' The count is the number of rows, one per search hit.
            If Not String.IsNullOrEmpty(Count) Then context.Variable.Set(Count, dtResult.Rows.Count)
            If Not String.IsNullOrEmpty(Files) Then context.Variable.Set(Files, dtResult)

            '' End Action-Code
        Catch ex As System.Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
    End Sub
#End Region

    '' Action-Code
    Private Function StringContains(ByVal txt As String, ByVal strings As List(Of String))
        For Each item As String In strings
            If txt.Contains(item) Then
                Return True
            End If
        Next
        Return False
    End Function
    '' End Action-Code
End Class
