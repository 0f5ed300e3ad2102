Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design


''' <summary>
''' Property-grid editor that shows a drop-down list of the table entries from
''' JobListSettings.Datasource, and returns the chosen entry's text as the property value.
''' </summary>
Friend Class EditListTableTypeConverter
    Inherits UITypeEditor

    ''' <summary>
    ''' Holds the service for the current edit so the selection handler can close the drop-down.
    ''' </summary>
    Private _edSvc As IWindowsFormsEditorService
    Private WithEvents _lstConditions As ListBox
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
        If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
            ' Send back a DropDown edit style. 
            Return UITypeEditorEditStyle.DropDown
        Else
            Return UITypeEditorEditStyle.None
        End If
    End Function
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' Without a context, an instance or a provider, the property is set to an empty string.
        If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
            Return ""
        End If

        If _lstConditions Is Nothing Then
            _lstConditions = New ListBox() With {.Height = 120, .MultiColumn = False, .SelectionMode = SelectionMode.One, .BackColor = Color.White}
        End If
        ' The list is filled only the first time; if loading fails it is left empty, so the next
        ' edit tries again.
        If _lstConditions.Items.Count = 0 Then
            Try
                ' A blank first entry lets the user clear the property.
                _lstConditions.Items.Add("") ' Add 1. blank line
                _lstConditions.Items.AddRange(JobListSettings.Datasource.Tables.ToArray)
            Catch ex As Exception
                _lstConditions.Items.Clear()
            End Try
        End If

        If value Is Nothing Then value = ""

        ' Setting Text selects the item with matching text; if nothing matches, the selection is
        ' cleared so no stale item shows.
        _lstConditions.Text = value

        If _lstConditions.Text <> value Then _lstConditions.SelectedIndex = -1

        ' DropDownControl blocks until the drop-down closes; then the listbox text is returned,
        ' e.g. picking the entry Orders yields "Orders".
        _edSvc = provider.GetService(GetType(IWindowsFormsEditorService))
        If _edSvc IsNot Nothing Then
            ' Add listbox to to the edit control
            _edSvc.DropDownControl(_lstConditions)
        End If
        Return _lstConditions.Text
    End Function

    ''' <summary>
    ''' Any change of selection closes the drop-down, so a single click commits the value.
    ''' </summary>
    Private Sub lstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _lstConditions.SelectedIndexChanged
        If _edSvc IsNot Nothing Then
            _edSvc.CloseDropDown()
        End If
    End Sub
End Class
