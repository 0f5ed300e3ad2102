' Stand-in for DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn (DevComponents.DotNetBar2):
' a grid combo box column whose editing control takes the column's drop-down style and reports
' when its list opens and closes (DropDownChange).
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar.Controls

    Public Class DropDownChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Expanded As Boolean
        Public Sub New(expanded As Boolean)
            Me.Expanded = expanded
        End Sub
    End Class

    Public Delegate Sub DropDownChangeEventHandler(sender As Object, e As DropDownChangeEventArgs)

    Public Class DataGridViewComboBoxExColumn
        Inherits DataGridViewComboBoxColumn

        Public Sub New()
            CellTemplate = New DataGridViewComboBoxExCell()
        End Sub

        Public Property DropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDownList
        Public Property DropDownHeight As Integer = 106
        Public Property IntegralHeight As Boolean = True
        Public Property ItemHeight As Integer = 13
        Public Property ImeMode As ImeMode = ImeMode.NoControl
        Public Property RightToLeft As RightToLeft = RightToLeft.No

        ''' <summary>Raised with the editing control as sender when its list opens or closes.</summary>
        Public Event DropDownChange As DropDownChangeEventHandler

        Friend Sub OnDropDownChange(sender As Object, expanded As Boolean)
            RaiseEvent DropDownChange(sender, New DropDownChangeEventArgs(expanded))
        End Sub

        Public Overrides Function Clone() As Object
            Dim c = DirectCast(MyBase.Clone(), DataGridViewComboBoxExColumn)
            c.DropDownStyle = DropDownStyle : c.DropDownHeight = DropDownHeight
            c.IntegralHeight = IntegralHeight : c.ItemHeight = ItemHeight
            Return c
        End Function

    End Class

    Public Class DataGridViewComboBoxExCell
        Inherits DataGridViewComboBoxCell

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(DataGridViewComboBoxExEditingControl)
            End Get
        End Property

        Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Dim ctl = TryCast(DataGridView.EditingControl, DataGridViewComboBoxExEditingControl)
            Dim col = TryCast(OwningColumn, DataGridViewComboBoxExColumn)
            If ctl Is Nothing OrElse col Is Nothing Then Return
            ctl.Column = col
            ctl.DropDownStyle = col.DropDownStyle
            ctl.DropDownHeight = col.DropDownHeight
            ctl.IntegralHeight = col.IntegralHeight
            If col.DropDownStyle <> ComboBoxStyle.DropDownList Then ctl.Text = Convert.ToString(initialFormattedValue)
        End Sub

        ''' <summary>A value that is not in the list shows as its text where the column lets one be typed.</summary>
        Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As System.ComponentModel.TypeConverter, formattedValueTypeConverter As System.ComponentModel.TypeConverter, context As DataGridViewDataErrorContexts) As Object
            Try
                Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
            Catch ex As Exception
                Dim col = TryCast(OwningColumn, DataGridViewComboBoxExColumn)
                If col Is Nothing OrElse col.DropDownStyle = ComboBoxStyle.DropDownList Then Throw
                Return If(IsDBNull(value), "", Convert.ToString(value))
            End Try
        End Function

        ''' <summary>A typed text that is not in the list is kept as the cell's value.</summary>
        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As System.ComponentModel.TypeConverter, valueTypeConverter As System.ComponentModel.TypeConverter) As Object
            Dim col = TryCast(OwningColumn, DataGridViewComboBoxExColumn)
            If col IsNot Nothing AndAlso col.DropDownStyle <> ComboBoxStyle.DropDownList AndAlso DataSource Is Nothing Then Return formattedValue
            Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
        End Function

    End Class

    Public Class DataGridViewComboBoxExEditingControl
        Inherits DataGridViewComboBoxEditingControl

        Friend Column As DataGridViewComboBoxExColumn

        Protected Overrides Sub OnDropDown(e As EventArgs)
            Column?.OnDropDownChange(Me, True)
            MyBase.OnDropDown(e)
        End Sub

        Protected Overrides Sub OnDropDownClosed(e As EventArgs)
            MyBase.OnDropDownClosed(e)
            Column?.OnDropDownChange(Me, False)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If DropDownStyle <> ComboBoxStyle.DropDownList Then EditingControlValueChanged = True : EditingControlDataGridView?.NotifyCurrentCellDirty(True)
        End Sub

    End Class

End Namespace
