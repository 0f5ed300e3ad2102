' Opens a hierarchical view of a metadata table and a parent-child table taken from two workflow
' variables. Run reads and validates both tables, then turns the alias settings into one list of
' alias sets per table through AliasSetsUtil.GetAliasSet. It packs the tables, options and alias
' sets into a MetaDataParentChildData object. That object becomes the DataContext of a window
' shown modally by WindowShow on an STA thread, and Run waits on Join, so it returns only after
' the window closes. Both alias passes share one aliasList, which is cleared before each pass.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Threading
Imports QuateTor.Interfaces

<Action("{92637911-A271-41A6-9A3B-D720BE3E7B46}",
        Name:="ShowMetaDataParentChildHierarchical",
        Title:="ShowMetaDataParentChildHierarchical_Title",
        Category:="TestAction_Catrgory",
        Description:="ShowMetaDataParentChildHierarchical_Description",
        Position:=3)>
Public Class ShowMetaDataParentChildHierarchical
    Implements IAction

    ''' <summary>
    ''' Variable name of the metadata table; Run rejects Nothing or an empty string before reading
    ''' it.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("ShowMetaDataParentChildHierarchical_DatatableMetaData_DisplayName")>
    <Description("ShowMetaDataParentChildHierarchical_DatatableMetaData_Description")>
    <DefaultValue("ShowMetaDataParentChildHierarchical_DatatableMetaData_DefaultValue")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property DatatableMetaData As String

    ''' <summary>
    ''' Variable name of the parent-child table, checked the same way after the metadata table has
    ''' been read.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("ShowMetaDataParentChildHierarchical_DatatableParentChild_DisplayName")>
    <Description("ShowMetaDataParentChildHierarchical_DatatableParentChild_Description")>
    <DefaultValue("ShowMetaDataParentChildHierarchical_DatatableParentChild_DefaultValue")>
    <PropertyOrder(2)>
    <Required>
    <Variable(True)>
    Public Property DatatableParentChild As String

    ''' <summary>
    ''' Controls how MetaDataAlias and ParentChildAlias are read. When True, each line names an
    ''' alias set. When False, the whole text goes to GetAliasSet as a single entry.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(3)>
    Public Property UseAliasSets As Boolean

    ''' <summary>
    ''' Multiline text; with UseAliasSets, each line becomes one lookup, in the order written.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property MetaDataAlias As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_ParentChildAlias_DisplayName")>
    <Description("Global_ParentChildAlias_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property ParentChildAlias As String

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ShowMetaDataParentChildHierarchical_Title_DisplayName")>
    <Description("ShowMetaDataParentChildHierarchical_Title_Description")>
    <PropertyOrder(1)>
    Public Property Title As String

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ShowMetaDataParentChildHierarchical_Collapsed_DisplayName")>
    <Description("ShowMetaDataParentChildHierarchical_Collapsed_Description")>
    <PropertyOrder(2)>
    Public Property Collapsed As Boolean

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ShowMetaDataParentChildHierarchical_OnlyNamedColumns_DisplayName")>
    <Description("ShowMetaDataParentChildHierarchical_OnlyNamedColumns_Description")>
    <PropertyOrder(3)>
    Public Property OnlyNamedColumns As Boolean

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ShowMetaDataParentChildHierarchical_HideParentChild_DisplayName")>
    <Description("ShowMetaDataParentChildHierarchical_HideParentChild_Description")>
    <PropertyOrder(4)>
    Public Property HideParentChild As Boolean

    Public Sub New()
        DatatableMetaData = My.Resources.Language.ShowMetaDataParentChildHierarchical_DatatableMetaData_DefaultValue
        DatatableParentChild = My.Resources.Language.ShowMetaDataParentChildHierarchical_DatatableParentChild_DefaultValue
        UseAliasSets = False
        MetaDataAlias = String.Empty
        ParentChildAlias = String.Empty
        Title = My.Resources.Language.ShowMetaDataParentChildHierarchical_Title
        Collapsed = False
        OnlyNamedColumns = False
        HideParentChild = False
    End Sub

    ''' <summary>
    ''' Checks run in this order: the metadata variable, the parent-child variable, the metadata
    ''' aliases, then the parent-child aliases. The first failure throws, and nothing is shown.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim dtMetaData As DataTable = Nothing
        Dim dtParentChild As DataTable = Nothing

        ' MetaData
        If DatatableMetaData Is Nothing OrElse DatatableMetaData.Length = 0 Then
            Throw New ApplicationException("Keine Variable für die Ergebnistebelle MetaData hinterlegt.")
        End If
        ' The Nothing check throws inside the Try, so its exception is caught below and rethrown
        ' with the same message and itself as inner exception. Other lookup failures keep their
        ' cause the same way.
        Try
            dtMetaData = context.Variable.Get(DatatableMetaData)
            If dtMetaData Is Nothing Then
                Throw New ApplicationException(String.Format("Keine Ergebnistabelle in Variable '{0}' vorhanden", Me.DatatableMetaData))
            End If
        Catch ex As Exception
            Throw New ApplicationException(String.Format("Keine Ergebnistabelle in Variable '{0}' vorhanden", Me.DatatableMetaData), ex)
        End Try

        ' ParentChild
        If DatatableParentChild Is Nothing OrElse DatatableParentChild.Length = 0 Then
            Throw New ApplicationException("Keine Variable für die Ergebnistebelle ParentChild hinterlegt.")
        End If
        Try
            dtParentChild = context.Variable.Get(DatatableParentChild)
            If dtParentChild Is Nothing Then
                Throw New ApplicationException(String.Format("Keine Ergebnistabelle in Variable '{0}' vorhanden", Me.DatatableParentChild))
            End If
        Catch ex As Exception
            Throw New ApplicationException(String.Format("Keine Ergebnistabelle in Variable '{0}' vorhanden", Me.DatatableParentChild), ex)
        End Try

        Dim aliasList As New List(Of String)
        Dim metadataAliasSets As New List(Of AliasSetsUtil.AliasSet)

        ' M E T A D A T A 
        ' Aliase zum Parse vorbereiten
        aliasList.Clear()
        ' With UseAliasSets and empty text, aliasList stays empty and metadataAliasSets ends up
        ' empty. Without UseAliasSets, exactly one lookup runs, even for an empty string. Example:
        ' "A" & vbNewLine & "B" gives two lookups, A then B; a trailing line break adds a third,
        ' empty entry.
        If Me.UseAliasSets Then
            If Not String.IsNullOrEmpty(Me.MetaDataAlias) Then
                aliasList.AddRange(Split(MetaDataAlias, vbNewLine))
            End If
        Else
            aliasList.Add(Me.MetaDataAlias)
        End If

        ' Aliase für MetaData aus Aliasset(s)
        For Each aliasstr As String In aliasList

            ' hole das aktuelle alias set
            Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
            Dim aliasetResult As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, aliasstr, aliasSet)
            ' Only the three listed results abort the run; any other result falls through and the
            ' returned aliasSet is added.
            Select Case aliasetResult
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, aliasstr))
            End Select

            ' Alias erfolgreich bearbeitet, hinzufügen
            metadataAliasSets.Add(aliasSet)

        Next

        ' P A R T E N T C H I L D

        Dim parentchildAliasSets As New List(Of AliasSetsUtil.AliasSet)

        ' Aliase zum Parse vorbereiten
        aliasList.Clear()
        ' aliasList was cleared just above; without that, the metadata entries would be looked up
        ' again as parent-child aliases.
        If Me.UseAliasSets Then
            If Not String.IsNullOrEmpty(Me.ParentChildAlias) Then
                aliasList.AddRange(Split(ParentChildAlias, vbNewLine))
            End If
        Else
            aliasList.Add(Me.ParentChildAlias)
        End If

        ' Aliase für ParentChild aus Aliasset(s)
        For Each aliasstr As String In aliasList

            ' hole das aktuelle alias set
            Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
            Dim aliasetResult As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, aliasstr, aliasSet)
            ' Same handling as the metadata pass, but with the parent-child messages, so the error
            ' tells which alias text failed.
            Select Case aliasetResult
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, aliasstr))
            End Select

            ' Alias erfolgreich bearbeitet, hinzufügen
            parentchildAliasSets.Add(aliasSet)

        Next

        ' Both alias lists go in as built, in line order; with UseAliasSets and no alias text they
        ' are empty.
        Dim data As New MetaDataParentChildData(dtMetaData, dtParentChild, Collapsed, OnlyNamedColumns, metadataAliasSets, parentchildAliasSets)
        data.HideParentChild = HideParentChild

        ' The title is resolved here on the calling thread, before the window thread starts.
        data.Title = context.Variable.Resolve(Title)

        Dim windowThread As New Thread(AddressOf WindowShow)
        ' The window must run on an STA thread, and the apartment state has to be set before
        ' Start.
        windowThread.SetApartmentState(ApartmentState.STA)

        ' Start the thread with the MetaDataParentChildData
        windowThread.Start(data)
        ' Wait for Join
        windowThread.Join()

    End Sub

    Private Sub WindowShow(data As MetaDataParentChildData)

        Try
            ' The window receives data as its DataContext and is shown modally. ShowDialog returns
            ' only when the window closes, which ends the thread and releases the Join in Run.
            Dim wnd As New WindowsMetaDataParentChild
            wnd.DataContext = data
            wnd.ShowInTaskbar = True
            wnd.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub

End Class
