' Copies details of a ViewBox class, looked up by guid, into workflow variables, and optionally
' does the same for one of that class's connected classes. Input properties hold expressions that
' Run resolves through context.Variable. Output properties hold the names of the variables to set.
' Run first makes sure ViewBoxSettings is initialized and then fills two independent sections in
' turn. Any output whose name is empty is skipped, and a guid that matches no class raises an
' ApplicationException.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{27AAF95F-D5E3-449B-9822-2B6BA73DF5FB}", Name:="ViewBoxInfo", Title:="ViewBoxInfo_Title", Category:="ViewBox_Category", Description:="ViewBoxInfo_Description", Position:=1)>
Public Class ViewBoxInfo : Implements IAction

  ''' <summary>
  ''' Resolved at run time; when it is empty or resolves to empty, none of the class outputs below
  ''' are written.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ClassInput", 1)>
  <DisplayName("ViewBoxInfo_ClassGuid_DisplayName")>
  <Description("ViewBoxInfo_ClassGuid_Description")>
  <PropertyOrder(1)>
  <Variable(False)>
  Public Property ClassGuid As String = ""

  ''' <summary>
  ''' Each output property names the variable to receive a value; leaving it empty means that value
  ''' is neither computed nor set.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ClassName_DisplayName")>
  <Description("ViewBoxInfo_ClassName_Description")>
  <PropertyOrder(1)>
  <Variable(True)>
  Public Property ClassName As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ClassDatasourceViewRead_DisplayName")>
  <Description("ViewBoxInfo_ClassDatasourceViewRead_Description")>
  <PropertyOrder(2)>
  <Variable(True)>
  Public Property ClassDatasourceView As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ClassDatasourceViewWrite_DisplayName")>
  <Description("ViewBoxInfo_ClassDatasourceViewWrite_Description")>
  <PropertyOrder(3)>
  <Variable(True)>
  Public Property ClassDatasourceViewWrite As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ClassDatasourceIndex_DisplayName")>
  <Description("ViewBoxInfo_ClassDatasourceIndex_Description")>
  <PropertyOrder(4)>
  <Variable(True)>
  Public Property ClassDatasourceIndex As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ClassDatasourcePreview_DisplayName")>
  <Description("ViewBoxInfo_ClassDatasourcePreview_Description")>
  <PropertyOrder(5)>
  <Variable(True)>
  Public Property ClassDatasourcePreview As String = ""

  ''' <summary>
  ''' The variable set through this name receives a List(Of String), not a single string.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ConnectedClasses_DisplayName")>
  <Description("ViewBoxInfo_ConnectedClasses_Description")>
  <PropertyOrder(6)>
  <Variable(True)>
  Public Property ConnectedClassesGuids As String = ""

  ''' <summary>
  ''' Receives the guids of every other class whose connected classes include the resolved
  ''' ClassGuid, which is the reverse of ConnectedClassesGuids.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ClassOutput", 2)>
  <DisplayName("ViewBoxInfo_ConnectedDestinationClassGuids_DisplayName")>
  <Description("ViewBoxInfo_ConnectedDestinationClassGuids_Description")>
  <PropertyOrder(7)>
  <Variable(True)>
  Public Property ConnectedDestinationClassGuids As String = ""

  ''' <summary>
  ''' Both ClassAreaGuid and LinkAreaGuid must be filled for the connected-class section to run;
  ''' this one is resolved and looked up like ClassGuid.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ConnectedClassInput", 3)>
  <DisplayName("ViewBoxInfo_ClassAreaGuid_DisplayName")>
  <Description("ViewBoxInfo_ClassAreaGuid_Description")>
  <PropertyOrder(1)>
  <Variable(False)>
  Public Property ClassAreaGuid As String = ""


  ''' <summary>
  ''' Its resolved value is matched case-insensitively against the guids of the class's connected
  ''' classes.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ConnectedClassInput", 3)>
  <DisplayName("ViewBoxInfo_LinkAreaGuid_DisplayName")>
  <Description("ViewBoxInfo_LinkAreaGuid_Description")>
  <PropertyOrder(2)>
  <Variable(False)>
  Public Property LinkAreaGuid As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ConnectedClassOutput", 4)>
  <DisplayName("ViewBoxInfo_ConnectedClassName_DisplayName")>
  <Description("ViewBoxInfo_ConnectedClassName_Description")>
  <PropertyOrder(1)>
  <Variable(True)>
  Public Property ConnectedClassName As String = ""

  ''' <summary>
  ''' The variable set through this name receives a DataTable with Name, Number and Type columns.
  ''' </summary>
  <CategoryOrder("ViewBoxInfo_Category_ConnectedClassOutput", 4)>
  <DisplayName("ViewBoxInfo_ConnectedClassAttributes_DisplayName")>
  <Description("ViewBoxInfo_ConnectedClassAttributes_Description")>
  <PropertyOrder(2)>
  <Variable(True)>
  Public Property ConnectedClassAttibutes As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ConnectedClassOutput", 4)>
  <DisplayName("ViewBoxInfo_ConnectedClassTableRead_DisplayName")>
  <Description("ViewBoxInfo_ConnectedClassTableRead_Description")>
  <PropertyOrder(3)>
  <Variable(True)>
  Public Property ConnectedClassTableRead As String = ""

  <CategoryOrder("ViewBoxInfo_Category_ConnectedClassOutput", 4)>
  <DisplayName("ViewBoxInfo_ConnectedClassTableWrite_DisplayName")>
  <Description("ViewBoxInfo_ConnectedClassTableWrite_Description")>
  <PropertyOrder(4)>
  <Variable(True)>
  Public Property ConnectedClassTableWrite As String = ""

  ''' <summary>
  ''' Runs the class section and then the connected-class section; neither depends on the other, so
  ''' either can be used alone.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

    ' ClassList lookups below depend on the settings being loaded, so initialization must come
    ' before any lookup.
    If Not Global.ViewBox.ViewBoxSettings.Initialized Then
      Global.ViewBox.ViewBoxSettings.Initialize()
    End If

    If Not String.IsNullOrEmpty(ClassGuid) Then
      Dim classGuidLocale As String = context.Variable.Resolve(ClassGuid)

      If Not String.IsNullOrEmpty(classGuidLocale) Then
        Dim classLocale As Global.ViewBox.Class = Global.ViewBox.ClassList.GetClassByGuid(classGuidLocale)

        ' A guid that resolves but matches no class stops the run with an error instead of leaving
        ' the outputs unchanged.
        If classLocale Is Nothing Then
          Throw New ApplicationException(String.Format(My.Resources.Language.ViewBoxInfo_Run_NoClassFound, classGuidLocale))
        End If

        If Not String.IsNullOrEmpty(ClassName) Then
          context.Variable.Set(ClassName, classLocale.Name)
        End If

        If Not String.IsNullOrEmpty(ClassDatasourceView) Then
          context.Variable.Set(ClassDatasourceView, classLocale.Datasource.ViewRead)
        End If

        If Not String.IsNullOrEmpty(ClassDatasourceViewWrite) Then
          context.Variable.Set(ClassDatasourceViewWrite, classLocale.Datasource.ViewWrite)
        End If

        If Not String.IsNullOrEmpty(ClassDatasourceIndex) Then
          context.Variable.Set(ClassDatasourceIndex, classLocale.Datasource.Index)
        End If

        If Not String.IsNullOrEmpty(ClassDatasourcePreview) Then
          context.Variable.Set(ClassDatasourcePreview, classLocale.Datasource.Preview)
        End If

        If Not String.IsNullOrEmpty(ConnectedClassesGuids) Then
          Dim guids As New List(Of String)
          ' Guids keep the order of classLocale.ConnectedClasses; a class with none yields an
          ' empty list.
          guids.AddRange(classLocale.ConnectedClasses.Select(Function(cc) cc.Guid))
          context.Variable.Set(ConnectedClassesGuids, guids)
        End If

        If Not String.IsNullOrEmpty(ConnectedDestinationClassGuids) Then
          Dim guids As New List(Of String)
          ' Scans every class in ClassList and keeps those that list classGuidLocale among their
          ' connected classes. The class itself is excluded even if it lists itself. Both
          ' comparisons use String.Equals or Contains, so they are ordinal and case-sensitive.
          ' Example: if class B's connected classes contain "abc" and the resolved guid is "abc",
          ' B's guid is added, but a stored "ABC" would not match.
          guids.AddRange(Global.ViewBox.ClassList.List.Where(Function(c) c.Guid.Equals(classGuidLocale) = False AndAlso c.ConnectedClasses.Select(Function(cc) cc.Guid).ToList.Contains(classGuidLocale)).Select(Function(c) c.Guid).ToList)
          context.Variable.Set(ConnectedDestinationClassGuids, guids)
        End If
      End If
    End If

    If Not String.IsNullOrEmpty(ClassAreaGuid) AndAlso Not String.IsNullOrEmpty(LinkAreaGuid) Then
      Dim classGuidLocale As String = context.Variable.Resolve(ClassAreaGuid)
      Dim linkAreaGuidLocale As String = context.Variable.Resolve(LinkAreaGuid)

      ' An expression that resolves to empty skips the section silently, with no error.
      If Not String.IsNullOrEmpty(classGuidLocale) AndAlso Not String.IsNullOrEmpty(linkAreaGuidLocale) Then
        Dim classLocale As Global.ViewBox.Class = Global.ViewBox.ClassList.GetClassByGuid(classGuidLocale)

        If classLocale Is Nothing Then
          Throw New ApplicationException(String.Format(My.Resources.Language.ViewBoxInfo_Run_NoClassFound, classGuidLocale))
        End If

        ' List.Find returns Nothing when no connected class matches, and the next check handles
        ' that case.
        Dim connectedClassLocale As Global.ViewBox.ConnectedClass = classLocale.ConnectedClasses.Find(Function(cc) cc.Guid.Equals(linkAreaGuidLocale, StringComparison.OrdinalIgnoreCase))

        If connectedClassLocale Is Nothing Then
          ' Reuses the no-class-found message, formatted with the link guid instead of the class
          ' guid.
          Throw New ApplicationException(String.Format(My.Resources.Language.ViewBoxInfo_Run_NoClassFound, linkAreaGuidLocale))
        End If

        If Not String.IsNullOrEmpty(ConnectedClassName) Then
          context.Variable.Set(ConnectedClassName, connectedClassLocale.Name)
        End If

        If Not String.IsNullOrEmpty(ConnectedClassAttibutes) Then
          ' Built fresh on each run, so earlier results never carry over.
          Dim areaAttributeTable As New DataTable
          areaAttributeTable.Columns.Add("Name", GetType(String))
          areaAttributeTable.Columns.Add("Number", GetType(Integer))
          areaAttributeTable.Columns.Add("Type", GetType(String))

          ' Only columns with Attribute above zero and with both AliasName and Attributetype set
          ' are included, and the Name column receives col.Name rather than the alias. Example: a
          ' column with Attribute 3, alias "A" and type "Text" becomes a row (Name, 3, "Text"),
          ' while one with Attribute 0 is dropped.
          For Each col As Global.ViewBox.Column In connectedClassLocale.Columns.List.Where(Function(c) c.Attribute > 0 AndAlso Not String.IsNullOrEmpty(c.AliasName) AndAlso Not String.IsNullOrEmpty(c.Attributetype))
            Dim newRow As DataRow = areaAttributeTable.NewRow()
            newRow("Name") = col.Name
            newRow("Number") = col.Attribute
            newRow("Type") = col.Attributetype
            areaAttributeTable.Rows.Add(newRow)
          Next col

          ' When no column qualifies, the variable still receives the empty three-column table.
          context.Variable.Set(ConnectedClassAttibutes, areaAttributeTable)
        End If

        ' The connected class's read and write tables are copied as they are, each only when its
        ' output name is given.
        If Not String.IsNullOrEmpty(ConnectedClassTableRead) Then
          context.Variable.Set(ConnectedClassTableRead, connectedClassLocale.TableRead)
        End If

        If Not String.IsNullOrEmpty(ConnectedClassTableWrite) Then
          context.Variable.Set(ConnectedClassTableWrite, connectedClassLocale.TableWrite)
        End If
      End If
    End If
  End Sub
End Class
