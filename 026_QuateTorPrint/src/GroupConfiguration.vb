' Edits one Group across three child controls: the SelectedObject setter hands the same Group to a
' property grid, to an assignments grid bound to its Assignments, and to Members1. Edits from any
' of them surface as the single Changed event. Property-grid edits are also passed on as
' PropertyValueChanged, so a host needs to listen to this one control only.
Imports QuateTor.Print.Lib
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class GroupConfiguration

    Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Event PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)

    Public Sub New()


        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        colInputFormat.HeaderText = My.Resources.Language.GroupConfiguration_dgvAssignments_colInputFormat
        colAlternativeInputFormat.HeaderText = My.Resources.Language.GroupConfiguration_dgvAssignments_colAlternativeInputFormat
    End Sub

    ''' <summary>
    ''' Commits any cell edit still open in the assignments grid so its value reaches the bound
    ''' Assignments; call it before reading the Group.
    ''' </summary>
    Public Sub EndEdit()
        dgvAssignments.EndEdit()
    End Sub


    Public Property SelectedObject As Group
        Get
            Return SolrotiaPropertyGrid1.SelectedObject
        End Get
        Set(ByVal value As Group)

            SolrotiaPropertyGrid1.SelectedObject = value
            ' Columns come only from the designer, so binding to Assignments does not add
            ' generated ones.
            dgvAssignments.AutoGenerateColumns = False

            If value Is Nothing Then
                dgvAssignments.DataSource = Nothing
            Else


                ' The combo column is rebuilt for each Group because its choices are that Group's
                ' formats.
                With CType(dgvAssignments.Columns("colAlternativeInputFormat"), DataGridViewComboBoxColumn)


                    ' Build the list for the column: 
                    Dim colList As New List(Of InputFormat)
                    ' An extra InputFormat with an empty Guid goes first, ahead of all of the
                    ' Group's formats.
                    colList.Add(New InputFormat With {.Guid = ""})
                    colList.AddRange(value.AllInputFormats)

                    .DataSource = colList
                    .DisplayMember = "Name"
                    ' Cells store the InputFormat object itself, read through its Instance member,
                    ' while Name is what the user sees.
                    .ValueMember = "Instance"
                    .ValueType = GetType(InputFormat)
                End With

                dgvAssignments.DataSource = value.Assignments
                dgvAssignments.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

            End If
            Members1.SelectedObject = value

        End Set
    End Property

    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged
        RaiseEvent PropertyValueChanged(Me, e)
        RaiseEvent Changed(Me, New System.EventArgs)
    End Sub


    ''' <summary>
    ''' Merely handling the event suppresses the grid's default error dialog, so a rejected cell
    ''' value is dropped without a message.
    ''' </summary>
    Private Sub dgvAssignments_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgvAssignments.DataError

        Return
    End Sub

    ''' <summary>
    ''' Fires as soon as a cell turns dirty, before its value is committed, so Changed is raised on
    ''' the first edit rather than on leaving the cell.
    ''' </summary>
    Private Sub dgvAssignments_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvAssignments.CurrentCellDirtyStateChanged

        RaiseEvent Changed(Me, New System.EventArgs)
    End Sub

    Private Sub Members1_Changed(ByVal s As Object, ByVal e As EventArgs) Handles Members1.Changed
        RaiseEvent Changed(Me, New System.EventArgs)
    End Sub
End Class
