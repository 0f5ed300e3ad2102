' Implements an action that opens a record editor for a class area or for a connected link area,
' chosen by the client run information. Run validates that information, loads the read and write
' tables, and packs everything into a FormShowValues object. It then starts FormShow on a separate
' STA thread and blocks with Join until the dialog closes. FormShow shows the ViewBoxEditorForm
' and writes its DialogResult back into the same FormShowValues object. Run reads that result only
' after Join returns, and on OK it stores the execute target in a context variable.
Imports System.ComponentModel
Imports System.Resources

Imports ViewBox
Imports QuateTor.Actions.ViewBox.My.Resources



''' <summary>
''' The only instance state is the Editor mode; every other value lives in locals of Run for a
''' single call.
''' </summary>
<Interfaces.Action("{18DCD0A6-FA22-4EE2-AF1D-FE5534620FD3}",
Name:="ViewBoxEditor",
Title:="ViewBoxEditor_Title",
Category:="ViewBox_Category",
Description:="ViewBoxEditor_Description",
Position:=4)>
Public Class ViewBoxEditor

  Implements Interfaces.IAction

  ''' <summary>
  ''' Backing field for Editor, read directly by Run when it fills the form parameters.
  ''' </summary>
  Private _Editor As ViewBoxEditor.EditorEnum

  Public Sub New()
    ' EditorEnum has no member with value 0, so the constructor sets Edit to match the
    ' DefaultValue attribute instead of leaving the field at 0.
    Editor = ViewBoxEditor.EditorEnum.Edit
  End Sub

#Region "Parameterdefinition"

  ''' <summary>
  ''' Selects whether Run opens an existing record (Edit) or a blank one (New); New is rejected
  ''' later in the link area.
  ''' </summary>
  <Interfaces.CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("ViewBoxEditor_Editor_DisplayName")>
  <Description("ViewBoxEditor_Editor_Description")>
  <DefaultValue(ViewBoxEditor.EditorEnum.Edit)>
  <Interfaces.PropertyOrder(1)>
  Public Property Editor As ViewBoxEditor.EditorEnum
    Get
      Return _Editor
    End Get
    Set(value As ViewBoxEditor.EditorEnum)
      _Editor = value
    End Set
  End Property

  Public Enum EditorEnum
    <Description("ViewBoxEditor_EditorEnum_Edit")>
    Edit = 1
    <Description("ViewBoxEditor_EditorEnum_New")>
    [New] = 2
  End Enum

#End Region

#Region "Class implementation"

  ''' <summary>
  ''' Builds the editor input from the client run info, shows the dialog and sets
  ''' ViewBox_ActionExecuteReturn only when the user confirms with OK.
  ''' </summary>
  Public Sub Run(ByVal context As Interfaces.IRunContext, ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run

    Dim clsGuid As String          'Guid of current Class
    Dim lnkClsGuid As String
    ' Stays Nothing in the class area; only the link-area branch fills it.
    Dim rsConnected As DataTable = Nothing

    ' Settings are initialized lazily, once, before any class lookup in this call.
    If (ViewBoxSettings.Initialized = False) Then
      ViewBoxSettings.Initialize()
    End If

    Try
      ' Slots used below: 0 class guid, 1 link class guid, 2 and 3 guid lists for the class and
      ' link areas, 4 connection value, 5 area selector; with Nothing or fewer than six entries,
      ' Run returns without showing anything.
      Dim info As List(Of Object) = context.RunInfo(Interfaces.IRunContext.RunInfoType.Client)
      If (info Is Nothing = False) Then
        If (info.Count >= 6) Then

          ' get class
          clsGuid = TryCast(info(0), String)                                     'Guid of current Class
          If (String.IsNullOrEmpty(clsGuid) = True) Then
            Throw New ApplicationException(Language.ViewBoxEditor_Run_NoClassGuid)
          End If
          'get class 
          Dim clsData As [Class] = ClassList.GetClassByGuid(clsGuid)
          If Not (clsData Is Nothing) Then

            ' get solrotia
            Dim dpsgui As String = ""
            If (Editor = EditorEnum.Edit) Then
              ' Only Edit mode needs a selected record, so in New mode dpsgui stays empty.
              Dim dpsdata As List(Of String) = TryCast(info(2), List(Of String))                'Guid of current solrotia
              If (dpsdata Is Nothing) Then
                Throw New ApplicationException(Language.ViewBoxEditor_Run_NoSolrotiaGuid)
              End If
              ' An empty selection ends the action quietly, while a missing list or an empty first
              ' guid is an error.
              If dpsdata.Count = 0 Then Exit Sub
              dpsgui = dpsdata(0)
              If (String.IsNullOrEmpty(dpsgui) = True) Then
                Throw New ApplicationException(Language.ViewBoxEditor_Run_NoSolrotiaGuid)
              End If
            End If

            ' link 
            Dim dpslinkgui As String = ""
            lnkClsGuid = ""
            Dim dpslgui As String = ""
            ' Val reads the leading number of the value, so "2" gives 2 and non-numeric text gives
            ' 0; the result is cast to ConnectionEnum without any range check.
            Dim connected As ConnectionEnum = CType(CInt(Val(info(4))), ConnectionEnum)
            Dim acea As ActionExecuteEnum
            Dim tablewrite As String = ""
            Dim clsObj As [Class] = Nothing
            Dim datasorce As Datasource
            Dim rsWrite As DataTable
            Dim rsRead As DataTable

            ' Zero selects the class area; any other number selects the link area, and a
            ' non-numeric value makes CInt throw into the outer Catch.
            If CInt(info(5)) = 0 Then
              ' A write view is required for both Edit and New in the class area.
              If String.IsNullOrEmpty(clsData.Datasource.ViewWrite) Then
                Throw New ApplicationException(Language.ViewBoxEditor_Run_NoViewWrite)
              End If
              If (Editor = EditorEnum.New) Then
                ' New passes an empty guid so that the tables are built without a selected record.
                rsRead = clsData.GetEditorRead("", [Class].ColumnOriginEnum.NotSpecified)
                rsWrite = clsData.GetEditorWrite("")
              Else
                rsRead = clsData.GetEditorRead(dpsgui, [Class].ColumnOriginEnum.NotSpecified)
                rsWrite = clsData.GetEditorWrite(dpsgui)
              End If
              ' Records which side the caller should execute on once OK is confirmed.
              acea = ActionExecuteEnum.ExecuteOnMaster
              datasorce = clsData.Datasource
              clsObj = clsData
            Else

              ' Checked before any link data is read, so New in the link area fails at once.
              If (Editor = EditorEnum.New) Then
                Throw New ApplicationException(Language.ViewBoxEditor_Run_EditorNewInLinkAreaNotPossible)
              End If

              ' link clas
              lnkClsGuid = TryCast(info(1), String)                                     'Guid of current Class
              If (String.IsNullOrEmpty(lnkClsGuid) = True) Then
                Throw New ApplicationException(Language.ViewBoxEditor_Run_NoClassGuid)
              End If
              'get class 
              Dim lnkCls As ConnectedClass = clsData.ConnectedClasses.Find(Function(concls As ConnectedClass) concls.Guid.Equals(lnkClsGuid, StringComparison.OrdinalIgnoreCase))
              If Not (lnkCls Is Nothing) Then

                ' get solrotia
                Dim dpslinkdata As List(Of String) = TryCast(info(3), List(Of String))                'Guid of current solrotia
                If (dpslinkdata Is Nothing) Then
                  Throw New ApplicationException(Language.ViewBoxEditor_Run_NoSolrotiaGuid)
                End If
                If dpslinkdata.Count = 0 Then Exit Sub
                dpslinkgui = dpslinkdata(0)
                If (String.IsNullOrEmpty(dpslinkgui) = True) Then
                  Throw New ApplicationException(Language.ViewBoxEditor_Run_NoSolrotiaGuid)
                End If

                ' dpsgui here always holds the class-area guid from info(2), because New mode was
                ' rejected above.
                rsRead = lnkCls.GetEditorRead(dpslinkgui, dpsgui, dpslgui)
                rsWrite = lnkCls.GetEditorWrite(dpslinkgui, dpsgui)
                ' Only the link area supplies a connected write table and a target table name to
                ' the form.
                rsConnected = lnkCls.GetEditorConnectedWrite(dpslinkgui)
                acea = ActionExecuteEnum.ExecuteOnConnected
                datasorce = lnkCls.Class.Datasource
                tablewrite = lnkCls.TableWrite
                clsObj = lnkCls.Class
              Else
                Throw New ApplicationException(String.Format(Language.ViewBoxEditor_Run_NoClassExists, lnkClsGuid))
              End If

            End If

            ' datas
            If rsRead Is Nothing OrElse rsRead.Rows.Count = 0 Then
              ' The read table must contain at least one row, whereas the write table only needs
              ' to exist and may be empty.
              Throw New ApplicationException(Language.ViewBoxEditor_Run_NoDataRead)
            End If
            If (rsWrite Is Nothing) Then
              Throw New ApplicationException(Language.ViewBoxEditor_Run_NoDataRead)
            End If

            ' Bundles every input into one object, because the thread start passes FormShow a
            ' single argument.
            Dim frmpar As New FormShowValues With {.CcTableWrite = tablewrite, _
                                                  .ClassClassAreaGuid = clsGuid, _
                                                  .ClassLinkAreaGuid = lnkClsGuid, _
                                                  .ClsData = clsObj, _
                                                  .ConnectedGuid = dpslinkgui, _
                                                  .Connection = connected, _
                                                  .DatasorceWrite = datasorce, _
                                                  .SolrotiaClassAreaGuid = dpsgui, _
                                                  .SolrotiaLinkAreaGuid = dpslgui, _
                                                  .Editor = _Editor, _
                                                  .RsConnected = rsConnected, _
                                                  .RsRead = rsRead, _
                                                  .RsWrite = rsWrite}
            ' Windows Forms dialogs need a single-threaded apartment, so the form runs on its own
            ' STA thread.
            Dim thr As New Threading.Thread(AddressOf FormShow)
            thr.SetApartmentState(Threading.ApartmentState.STA)
            thr.Start(frmpar)
            ' Join blocks Run until the dialog closes, which guarantees that FormShow has written
            ' DialogResult before it is read below.
            thr.Join()

            ' Cancel, or the default None, leaves the context variable unchanged.
            If (frmpar.DialogResult = Windows.Forms.DialogResult.OK) Then
              ' Stores ExecuteOnMaster for the class area or ExecuteOnConnected for the link area.
              context.Variable.Set("ViewBox_ActionExecuteReturn", acea)
            End If
          Else
            ' A class guid that ClassList cannot resolve is reported using that guid in the
            ' message.
            Throw New ApplicationException(String.Format(Language.ViewBoxEditor_Run_NoClassExists, clsGuid))
          End If
        End If
      End If

    Catch ex As Exception
      ' Every failure, including the ApplicationExceptions thrown above, is rethrown as a new
      ' exception that carries only the prefixed message and no inner exception.
      Throw New ApplicationException(String.Format("viewbox editor failed: {0}", ex.Message))

    End Try

  End Sub


  ''' <summary>
  ''' Runs on the STA thread started by Run; the result travels back through the shared values
  ''' object, not through a return value.
  ''' </summary>
  Private Sub FormShow(ByVal values As FormShowValues)

    Dim frmpar As FormShowValues = values
    Using frm As New ViewBoxEditorForm(frmpar.Editor, _
                                       frmpar.RsRead, _
                                       frmpar.RsWrite, _
                                       frmpar.DatasorceWrite, _
                                       frmpar.RsConnected, _
                                       frmpar.CcTableWrite, _
                                       frmpar.ConnectedGuid, _
                                       frmpar.ClassClassAreaGuid, _
                                       frmpar.SolrotiaClassAreaGuid, _
                                       frmpar.ClassLinkAreaGuid, _
                                       frmpar.SolrotiaLinkAreaGuid, _
                                       frmpar.Connection, _
                                       frmpar.ClsData)

      ' ShowDialog blocks this thread until the user closes the form; Using then disposes the
      ' form.
      frmpar.DialogResult = frm.ShowDialog()

    End Using
    ' Clears only this local reference; Run still holds the same object and reads DialogResult
    ' from it.
    frmpar = Nothing

  End Sub

  ''' <summary>
  ''' Carrier object passed from Run to FormShow, filled before the thread starts and read back
  ''' after Join; Start and Join order all access, so there is no locking.
  ''' </summary>
  Private Class FormShowValues

    Private _Editor As ViewBoxEditor.EditorEnum
    Public Property Editor() As ViewBoxEditor.EditorEnum
      Get
        Return _Editor
      End Get
      Set(ByVal value As ViewBoxEditor.EditorEnum)
        _Editor = value
      End Set
    End Property

    Private _RsRead As DataTable
    Public Property RsRead() As DataTable
      Get
        Return _RsRead
      End Get
      Set(ByVal value As DataTable)
        _RsRead = value
      End Set
    End Property

    Private _RsWrite As DataTable
    Public Property RsWrite() As DataTable
      Get
        Return _RsWrite
      End Get
      Set(ByVal value As DataTable)
        _RsWrite = value
      End Set
    End Property

    Private _DatasorceWrite As Datasource
    Public Property DatasorceWrite() As Datasource
      Get
        Return _DatasorceWrite
      End Get
      Set(ByVal value As Datasource)
        _DatasorceWrite = value
      End Set
    End Property

    ''' <summary>
    ''' Nothing in the class area; set only in the link area.
    ''' </summary>
    Private _RsConnected As System.Data.DataTable
    Public Property RsConnected() As DataTable
      Get
        Return _RsConnected
      End Get
      Set(ByVal value As DataTable)
        _RsConnected = value
      End Set
    End Property

    ''' <summary>
    ''' An empty string in the class area; set to the connected class's write table in the link
    ''' area.
    ''' </summary>
    Private _CcTableWrite As String
    Public Property CcTableWrite() As String
      Get
        Return _CcTableWrite
      End Get
      Set(ByVal value As String)
        _CcTableWrite = value
      End Set
    End Property

    ''' <summary>
    ''' Holds the link-area record guid; empty in the class area.
    ''' </summary>
    Private _ConnectedGuid As String
    Public Property ConnectedGuid() As String
      Get
        Return _ConnectedGuid
      End Get
      Set(ByVal value As String)
        _ConnectedGuid = value
      End Set
    End Property

    Private _ClassClassAreaGuid As String
    Public Property ClassClassAreaGuid() As String
      Get
        Return _ClassClassAreaGuid
      End Get
      Set(ByVal value As String)
        _ClassClassAreaGuid = value
      End Set
    End Property

    ''' <summary>
    ''' Holds the class-area record guid; empty in New mode.
    ''' </summary>
    Private _SolrotiaClassAreaGuid As String
    Public Property SolrotiaClassAreaGuid() As String
      Get
        Return _SolrotiaClassAreaGuid
      End Get
      Set(ByVal value As String)
        _SolrotiaClassAreaGuid = value
      End Set
    End Property

    Private _ClassLinkAreaGuid As String
    Public Property ClassLinkAreaGuid() As String
      Get
        Return _ClassLinkAreaGuid
      End Get
      Set(ByVal value As String)
        _ClassLinkAreaGuid = value
      End Set
    End Property

    Private _SolrotiaLinkAreaGuid As String
    Public Property SolrotiaLinkAreaGuid() As String
      Get
        Return _SolrotiaLinkAreaGuid
      End Get
      Set(ByVal value As String)
        _SolrotiaLinkAreaGuid = value
      End Set
    End Property

    Private _Connection As ConnectionEnum
    Public Property Connection() As ConnectionEnum
      Get
        Return _Connection
      End Get
      Set(ByVal value As ConnectionEnum)
        _Connection = value
      End Set
    End Property

    Private _ClsData As [Class]
    Public Property ClsData() As [Class]
      Get
        Return _ClsData
      End Get
      Set(ByVal value As [Class])
        _ClsData = value
      End Set
    End Property


    ''' <summary>
    ''' Stays None until FormShow assigns the dialog result.
    ''' </summary>
    Private _DialogResult As System.Windows.Forms.DialogResult
    Public Property DialogResult() As System.Windows.Forms.DialogResult
      Get
        Return _DialogResult
      End Get
      Set(ByVal value As System.Windows.Forms.DialogResult)
        _DialogResult = value
      End Set
    End Property

  End Class

#End Region

End Class
