' Lists a license row for each distinct assembly among the configured actions whose license type
' is not None, and lets the user enter or register serials before saving them to settings. The
' Load handler fills a private DataTable that the grid binds to. The register button and cell
' validation both build a License from a row's name, type-derived key and serial. The OK button
' compares every row with the stored settings and saves only if something differs.
Imports System.Data
Imports QuateTor.Interfaces

Public Class FormLicense
  ''' <summary>
  ''' The backing table is shared by all handlers, and its columns are added only in Load.
  ''' </summary>
  Private _dt As New DataTable

  Public Sub New()
    InitializeComponent()
    Me.Text = My.Resources.Language.FormLicense_Title
    colAssembly.HeaderText = My.Resources.Language.FormLicense_colAssembly
    colLicense.HeaderText = My.Resources.Language.FormLicense_colLicense
    colRegisterOnline.HeaderText = My.Resources.Language.FormLicense_colRegisterOnline
    colRegisterOnline.Text = My.Resources.Language.FormLicense_colRegisterOnline_btn
    OK_Button.Text = My.Resources.Language.Cmd_OK
    Cancel_Button.Text = My.Resources.Language.Cmd_Cancel
  End Sub

  Private Sub FormLicense_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    _dt.Columns.Add("Assembly", GetType(System.String))
    ' Keeps the enum itself so the handlers can cast it back to pick the VIP or normal key.
    _dt.Columns.Add("Type", GetType(LicenseEnum))
    _dt.Columns.Add("License", GetType(System.String))

    Dim assemblies As New List(Of String)
    For Each action As Action In QuateTorConfiguration.ActionList.Actions
      ' Duplicates are detected by assembly name, though the row shows License.Name, so the first
      ' action seen for an assembly supplies its row.
      If action.License.Type <> LicenseEnum.None AndAlso Not assemblies.Contains(action.AssemblyName.Name) Then
        assemblies.Add(action.AssemblyName.Name)
        Dim dr As DataRow = _dt.NewRow
        dr("Assembly") = action.License.Name
        dr("Type") = action.License.Type
        dr("License") = action.License.Sn
        _dt.Rows.Add(dr)
      End If
    Next
    ' The grid columns are defined in the designer, so the table's columns must not generate extra
    ' ones.
    dgvLicense.AutoGenerateColumns = False
    dgvLicense.DataSource = _dt
    dgvLicense.AutoResizeColumns()
  End Sub

  Private Sub dgvLicense_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLicense.CellContentClick
    ' RowIndex of -1 is the header row, which has no bound item.
    If e.ColumnIndex = colRegisterOnline.Index AndAlso e.RowIndex >= 0 Then
      Dim rowView As DataRowView = TryCast(dgvLicense.Rows(e.RowIndex).DataBoundItem, DataRowView)
      Dim isVip As Boolean = False
      Dim license As SOLROTIA.FrameWork.Common.License
      ' None falls through with isVip left False, giving the same key as Normal.
      Select Case CType(rowView("Type"), LicenseEnum)
        Case LicenseEnum.None
        Case LicenseEnum.Normal
          isVip = False
        Case LicenseEnum.Vip
          isVip = True
      End Select
      ' Commits any pending cell edit before the row's serial is read.
      dgvLicense.EndEdit()
      license = New SOLROTIA.FrameWork.Common.License(CType(rowView("Assembly"), String), SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(isVip), rowView("License").ToString, False)
      ' Only a successful registration writes the returned serial back into the row.
      If license.Register(System.Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
        rowView("License") = license.Sn
        rowView.EndEdit()
      End If
    End If
  End Sub

  Private Sub dgvLicense_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvLicense.CellValidating
    ' An empty value skips the check, so a serial can be cleared.
    If e.ColumnIndex = colLicense.Index AndAlso Not String.IsNullOrEmpty(CStr(e.FormattedValue)) Then
      Dim rowView As DataRowView = TryCast(dgvLicense.Rows(e.RowIndex).DataBoundItem, DataRowView)
      Dim isVip As Boolean = False
      Dim result As Boolean
      Select Case CType(rowView("Type"), LicenseEnum)
        Case LicenseEnum.None
        Case LicenseEnum.Normal
          isVip = False
        Case LicenseEnum.Vip
          isVip = True
      End Select
      dgvLicense.EndEdit()
      Dim license As New SOLROTIA.FrameWork.Common.License(CType(rowView("Assembly"), String), SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(isVip), rowView("License").ToString, False)
      result = license.CheckLicenseKey
      If Not result Then
        ' Cancelling keeps the cell in edit mode after CheckLicenseKey fails.
        e.Cancel = True
        MsgBox(My.Resources.Language.FormLicense_Msg_LicenseRegisterFailed, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, My.Resources.Language.FormLicense_Title)
      End If
    End If
  End Sub

  Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
    Dim changed As Boolean = False
    dgvLicense.EndEdit()
    For Each roView As DataRow In _dt.Rows
      Dim newLicense As String = roView("License").ToString
      ' Only differing serials are written, and Save plus the message run once if any changed.
      If Not QuateTorSettings.License(CType(roView("Assembly"), String)).Equals(newLicense) Then
        QuateTorSettings.License(CType(roView("Assembly"), String)) = newLicense
        changed = True
      End If
    Next
    If changed Then
      QuateTorSettings.Save()
      MsgBox(My.Resources.Language.FormLicense_Msg_LicenseChanged, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, My.Resources.Language.FormLicense_Title)
    End If

    ' The form closes whether or not anything was saved.
    Close()
  End Sub


End Class
