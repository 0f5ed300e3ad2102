' Provides two property-grid helpers: a drop-down editor listing the variable names used by the
' edited object's job, and a converter that shows Boolean values as localized yes/no words. For
' the editor, EditValue builds a fresh ListBox on each call and fills it with the sorted variable
' names plus a blank entry. It preselects the current value with its percent signs removed and
' shows the list through the editor service, and picking an item closes the drop-down through the
' handler. The chosen name comes back wrapped in percent signs unless the property's converter is
' StringVariableTypeConverter.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Converter

''' <summary>
''' Drop-down editor whose list and service fields persist between EditValue calls on the same
''' editor instance.
''' </summary>
Class VariableListTypeConverter
    Inherits UITypeEditor
    ''' <summary>
    ''' Stored by EditValue so the selection handler can close the drop-down it opened.
    ''' </summary>
    Private _edSvc As IWindowsFormsEditorService
    ''' <summary>
    ''' WithEvents makes the Handles clause follow whichever ListBox is currently assigned, so
    ''' replacing the list rewires the handler.
    ''' </summary>
    Private WithEvents LstConditions As ListBox

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' With no instance there is no job to read variables from, so the grid gets no drop-down
        ' button.
        If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
            Return UITypeEditorEditStyle.DropDown
        End If
        Return UITypeEditorEditStyle.None
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso provider IsNot Nothing Then
            ' The previous list is disposed only after the new one is assigned, so the event
            ' wiring has already moved to the new list.
            Dim oldList As ListBox = LstConditions
            LstConditions = New ListBox With {.Height = 480, .MultiColumn = False, .SelectionMode = SelectionMode.One,
                                              .BackColor = Color.White}
            If oldList IsNot Nothing Then oldList.Dispose()
            Dim list As List(Of String)
            Try
                ' If the instance is not a CustomClass, or reading its variables fails, the list
                ' falls back to empty and only the blank entry is offered.
                list = CType(context.Instance, CustomPropertyGrid.CustomClass).Job.UsedVariables
            Catch ex As Exception
                list = New List(Of String)
            End Try

            list.Sort()
            For Each s In list
                LstConditions.Items.Add(s)
            Next
            ' The blank entry gives the user a way to clear the value.
            LstConditions.Items.Add("")
            ' Keeps the untouched incoming value to return when the final text matches no list
            ' item.
            Dim def As Object = value
            If value Is Nothing Then value = ""
            ' For example "%Name%" becomes "Name", so it can match the bare list entries.
            value = Replace(value.ToString(), "%", "")
            LstConditions.Text = value
            If LstConditions.Text <> value Then
                LstConditions.SelectedIndex = -1
            End If

            _edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If _edSvc IsNot Nothing Then
                ' DropDownControl blocks until the drop-down closes, so the lines below read the
                ' user's final selection.
                _edSvc.DropDownControl(LstConditions)
            End If
            ' Picking "Name" returns "%Name%", or plain "Name" under StringVariableTypeConverter,
            ' and picking the blank entry returns an empty string.
            If LstConditions.Text.Length > 0 Then
                If context.PropertyDescriptor.Converter.GetType() Is GetType(StringVariableTypeConverter) Then Return LstConditions.Text
                If LstConditions.SelectedIndex = -1 Then Return def
                Return "%" & LstConditions.Text & "%"
            Else
                Return ""
            End If
        End If
        Return ""
    End Function

    Private Sub LstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstConditions.SelectedIndexChanged
        If _edSvc IsNot Nothing Then _edSvc.CloseDropDown()
    End Sub
End Class

''' <summary>
''' Shows Boolean values as the localized yes/no words and parses those words back.
''' </summary>
Class YesNoTypeConverter
    Inherits TypeConverter
    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
        If destinationType Is GetType(String) Then Return True
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
        If value.GetType() Is GetType(String) Then
            ' The comparison ignores case, so "YES" and "yes" both match the localized word.
            If CStr(value).ToLower() = My.Resources.Language.CustomProperty_Yes.ToLower() Then Return True
            If CStr(value).ToLower() = My.Resources.Language.CustomProperty_No.ToLower() Then Return False
            ' Any other string is rejected, and the message names both accepted words.
            Throw New ApplicationException(String.Format(My.Resources.Language.CustomProperty_MustBeYesNo, My.Resources.Language.CustomProperty_Yes, My.Resources.Language.CustomProperty_No))
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType Is GetType(String) Then
            Return IIf(CBool(value), My.Resources.Language.CustomProperty_Yes, My.Resources.Language.CustomProperty_No)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Offers exactly True and False, and the grid shows them through ConvertTo as the localized
    ''' words.
    ''' </summary>
    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Dim values(1) As Boolean
        values(0) = True
        values(1) = False
        Return New StandardValuesCollection(values)
    End Function
End Class

End Namespace
