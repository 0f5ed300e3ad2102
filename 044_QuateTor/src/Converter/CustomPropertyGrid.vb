' Supports property-grid editing of a CustomPropertyGrid.CustomClass. Type converters offer
' drop-down choices, normalise variable references to the %name% form, and show enum members by
' their description text. UI type editors open file dialogs or a syntax editor window. Each
' converter and editor finds its metadata (list, filter, title, syntax and io type) through
' cc(cc.IndexOf(PropertyDescriptor.Name)), so the grid descriptor's name must match an entry in
' the CustomClass. File values are resolved against the folder of the job file, and values for
' files inside that folder are stored as bare names.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports QuateTor.Interfaces
Imports System.Linq

Namespace Converter
''' <summary>
''' Supplies a fixed drop-down for a string property, taken from the List of the CustomClass entry
''' whose name matches the grid descriptor.
''' </summary>
Friend Class ListStringTypeConverter
    Inherits StringConverter

    ''' <summary>
    ''' context.instance must be a CustomPropertyGrid.CustomClass. Each list item passes through
    ''' GetString before display, so the shown and stored text is what GetString returns.
    ''' </summary>
    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim l As List(Of String) = New List(Of String)()
        Dim cc As CustomPropertyGrid.CustomClass = context.instance
        For Each s As String In cc(cc.IndexOf(context.PropertyDescriptor.Name)).List
            l.Add(CustomPropertyGrid.GetString(s))
        Next
        Return New StandardValuesCollection(l)

    End Function

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returning True makes the list exclusive, so the grid offers a non-editable drop-down and
    ''' only these entries can be chosen.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Same drop-down as ListStringTypeConverter, extended by the job's variables as further selectable
''' entries.
''' </summary>
Friend Class ListStringAndVariableTypeConverter
    Inherits StringConverter

    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Dim l As New List(Of String)()
        Dim cc As CustomPropertyGrid.CustomClass = context.instance
        For Each s As String In cc(cc.IndexOf(context.PropertyDescriptor.Name)).List
            l.Add(CustomPropertyGrid.GetString(s))
        Next
        ' Each used variable name is wrapped in percent signs, and the wrapped names are sorted
        ' and appended after the list items. For variables b and a, the tail is %a%, %b%.
        For Each v In cc.Job.UsedVariables.Select(Function(va) $"%{va}%").OrderBy(Function(va) va)
            l.Add(v)
        Next
        Return New StandardValuesCollection(l)
    End Function

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
''' <summary>
''' Normalises a string property to the %name% form in both directions of conversion.
''' </summary>
Friend Class StringVariableTypeConverter
    Inherits StringConverter

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, ByVal value As [Object], destinationType As Type) As [Object]
        ' Trims, strips every percent sign and wraps the rest once, so " %ab%c " becomes %abc%. An
        ' empty or all-blank value stays empty rather than becoming %%.
        If value IsNot Nothing And destinationType Is GetType(System.String) Then
            value = Trim(value.ToString())
            If value.ToString().Length > 0 Then
                value = "%" & Replace(value, "%", "") & "%"
            End If
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    ''' <summary>
    ''' Applies the same normalisation to text typed into the grid before the base StringConverter
    ''' handles it, so stored values are already wrapped.
    ''' </summary>
    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, ByVal value As [Object]) As [Object]

        If value IsNot Nothing Then
            value = Trim(value.ToString())
            If value.ToString().Length > 0 Then
                value = "%" & Replace(value, "%", "") & "%"
            End If
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function


End Class
''' <summary>
''' Shows enum members by their DescriptionAttribute text, passed through GetString, and maps that
''' text back to the member.
''' </summary>
Friend Class EnumTypeConverter
    Inherits EnumConverter

    ''' <summary>
    ''' Kept because both conversion methods reflect over this enum's fields.
    ''' </summary>
    Private ReadOnly _enumType As Type
    Public Sub New(type As Type)
        MyBase.New(type)
        Me._enumType = type
    End Sub

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destType As Type) As Boolean
        Return destType Is GetType(String)
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object], destType As Type) As [Object]

        Dim fi As System.Reflection.FieldInfo = Nothing

        Try
            ' Enum.GetName returns Nothing for a value with no named member, and GetField then
            ' throws, which leads into the fallback below.
            fi = _enumType.GetField([Enum].GetName(_enumType, value))
        Catch e As Exception
            ' The field is unknown, e.g. because a new field was added to the
            ' enum but since then no switch to that value was made.
            ' Return the first value in that case.
            If _enumType.GetFields().Length > 0 Then
                ' The fallback first tries the member with value 0. If there is none, it takes the
                ' field at index 1 of GetFields().
                Try
                    fi = _enumType.GetField([Enum].GetName(_enumType, 0))
                Catch ex As Exception
                    fi = _enumType.GetFields().ElementAt(1)
                End Try
            End If
        End Try

        ' With a description, its GetString text is returned. Without one, value.ToString() of the
        ' incoming value is returned, even when fi came from the fallback.
        If fi IsNot Nothing Then
            Dim dna As DescriptionAttribute = CType(Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)
            If dna IsNot Nothing Then
                Return CustomPropertyGrid.GetString(dna.Description)
            Else
                Return value.ToString()
            End If
        End If

        ' Reached when no field could be resolved, for example when the enum type exposes no
        ' fields.
        Return Nothing
    End Function

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, srcType As Type) As Boolean
        Return srcType Is GetType(String)
    End Function

    ''' <summary>
    ''' Looks for a field whose description text, after GetString, equals the given string exactly
    ''' and case-sensitively; the first match in field order wins.
    ''' </summary>
    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object]) As [Object]

        For Each fi As System.Reflection.FieldInfo In _enumType.GetFields()
            Dim dna As DescriptionAttribute = CType(Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)

            If (dna IsNot Nothing) AndAlso (DirectCast(value, String) = CustomPropertyGrid.GetString(dna.Description)) Then
                Return [Enum].Parse(_enumType, fi.Name)
            End If
        Next

        ' Without a description match, the text is parsed as a member name. Unparseable text
        ' yields the value-0 member, or the value of field index 1, instead of an error.
        Try
            Return [Enum].Parse(_enumType, DirectCast(value, String))
        Catch e As Exception
            If _enumType.GetFields().Length > 0 Then
                Try
                    Return _enumType.GetField([Enum].GetName(_enumType, 0)).GetValue(Nothing)
                Catch ex As Exception
                    Return _enumType.GetFields().ElementAt(1).GetValue(Nothing)
                End Try
            Else
                ' Nothing only when the enum type exposes no fields at all.
                Return Nothing
            End If
        End Try

    End Function


End Class

''' <summary>
''' Modal editor that lets the user pick an existing file for a property, using the filter and title
''' stored on the property entry.
''' </summary>
Friend Class FileOpenDialog
    Inherits UITypeEditor

    ''' <summary>
    ''' The dialog lives as long as this editor object, so settings from an earlier EditValue call
    ''' carry over. FileName is overwritten only when the current value is non-empty.
    ''' </summary>
    Private ReadOnly _openFileDialog As New OpenFileDialog()
    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
            Dim cc As CustomPropertyGrid.CustomClass = context.instance

            Dim s_title As String = ""
            Dim s_filter As String = My.Resources.Language.Global_AllFiles
            Dim s_full_file As String = String.Empty
            Dim s_path As String = String.Empty
            Dim currentJob As Job = Nothing

            Dim s As String = TryCast(value, String)

            ' Failures here are swallowed, leaving the all-files filter and an empty title.
            ' Because the job is read first, a failure there also skips reading the entry's filter
            ' and title.
            Try
                currentJob = cc.Job()
                If String.IsNullOrEmpty(currentJob.JobFile) = False Then
                    s_path = IO.Path.GetDirectoryName(currentJob.JobFile)
                End If

                s_filter = cc(cc.IndexOf(context.PropertyDescriptor.Name)).FileDialogFilter
                s_title = cc(cc.IndexOf(context.PropertyDescriptor.Name)).FileDialogTitle

            Catch
            End Try


            With Me._openFileDialog

                If String.IsNullOrEmpty(TryCast(value, String)) = False Then
                    Try
                        .FileName = IO.Path.GetFileName(CType(value, String))
                    Catch
                    End Try
                End If

                .Title = s_title
                .Filter = s_filter
                .ShowReadOnly = False
                .ValidateNames = True
                .CheckFileExists = True

                ' The folder of the current value wins over the job file's folder. For a bare name
                ' like a.txt, GetDirectoryName is empty, so the job folder is used.
                Dim sPath As String = String.Empty
                Try
                    sPath = IO.Path.GetDirectoryName(s)
                Catch
                End Try

                If String.IsNullOrEmpty(sPath) = False Then
                    .InitialDirectory = sPath
                Else
                    If String.IsNullOrEmpty(s_path) = False Then
                        .InitialDirectory = s_path
                    End If
                End If

                ' On OK, the full path of the chosen file replaces the value; on cancel, the
                ' incoming value is returned unchanged.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                    value = Me._openFileDialog.FileName
                End If
            End With

        End If
        Return CType(value, [String])
    End Function

    ''' <summary>
    ''' Modal style makes the grid show an ellipsis button that calls EditValue; without an
    ''' instance, the base style applies.
    ''' </summary>
    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If (context IsNot Nothing) And (context.Instance IsNot Nothing) Then
            ' Display ellipses when user can edit Me.
            Return UITypeEditorEditStyle.Modal
        End If

        Return MyBase.GetEditStyle(context)
    End Function
End Class
''' <summary>
''' Counterpart of FileOpenDialog for choosing a target file, whose path need not exist yet.
''' </summary>
Friend Class FileSaveDialog
    Inherits UITypeEditor

    Private ReadOnly _saveFileDialog As SaveFileDialog = New SaveFileDialog()

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If (context IsNot Nothing) And (context.Instance IsNot Nothing) Then
            ' Display ellipses when user can edit Me.
            Return UITypeEditorEditStyle.Modal
        End If

        Return MyBase.GetEditStyle(context)
    End Function
    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object

        If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then

            With Me._saveFileDialog

                ' A Nothing value compares equal to an empty string in VB, so it skips the
                ' file-name preset.
                If CType(value, String) <> "" Then
                    _saveFileDialog.FileName = IO.Path.GetFileName(CType(value, String))
                End If

                Dim cc As CustomPropertyGrid.CustomClass = context.instance

                ' The title lookup sits outside the Try, so an exception from it leaves EditValue;
                ' only the filter falls back to all files.
                .Title = cc.Item(cc.IndexOf(context.PropertyDescriptor.Name)).FileDialogTitle

                Try
                    .Filter = cc.Item(cc.IndexOf(context.PropertyDescriptor.Name)).FileDialogFilter
                Catch ex As Exception
                    .Filter = My.Resources.Language.Global_AllFiles
                End Try

                .ValidateNames = True

                ' FileDialog in gewähltes Verzeichnis öffnen
                If value IsNot Nothing AndAlso value.ToString().Length > 0 Then _
                    .InitialDirectory = IO.Path.GetDirectoryName(CType(value, String))

                ' Returns the full chosen path on OK, otherwise the incoming value.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                    value = Me._saveFileDialog.FileName
                End If
            End With

        End If

        Return CType(value, [String])
    End Function

End Class
''' <summary>
''' Opens a code or text property in an EditorWindow, reading and writing a linked file when the
''' property is file-backed, and returns the new property value.
''' </summary>
Friend Class SyntaxEditorConverter
    Inherits UITypeEditor

    Private ReadOnly _openFileDialog As New OpenFileDialog()

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
            Dim cc As CustomPropertyGrid.CustomClass = context.instance

            ' The work is in EditValueCustomPropertyGrid so it can also be called with a
            ' CustomClass and property name directly, outside a grid context.
            Return EditValueCustomPropertyGrid(cc, context.PropertyDescriptor.Name, value)
        End If
        Return CType(value, [String])
    End Function

    ''' <summary>
    ''' Returns the edited text for inline properties, or a file name (bare when inside the job
    ''' folder, otherwise full) for file-backed ones. On cancel, the incoming value is returned.
    ''' </summary>
    Public Function EditValueCustomPropertyGrid(cc As CustomPropertyGrid.CustomClass, propertyname As String, value As Object) As Object

        If cc IsNot Nothing Then

            Dim s_title As String = ""
            Dim s_filter As String = My.Resources.Language.Global_AllFiles
            Dim _ext As List(Of String) = New List(Of String)()
            Dim s_path As String = String.Empty
            Dim currentJob As Job = Nothing

            Dim s As String = TryCast(value, String)
            Dim _title As String = String.Empty

            If s Is Nothing Then s = String.Empty

            Dim _syntaxeditortype As SyntaxEditorAttribute.SyntaxType
            Dim _syntaxeditorio As SyntaxEditorAttribute.IoType
            ' Metadata loading stops at the first exception. With no job, currentJob stays
            ' Nothing, and the syntax type, io type, filter and title keep their defaults.
            Try
                currentJob = cc.Job()
                If String.IsNullOrEmpty(currentJob.JobFile) = False Then
                    s_path = IO.Path.GetDirectoryName(currentJob.JobFile)
                End If

                s_filter = cc.Item(cc.IndexOf(propertyname)).FileDialogFilter
                s_title = cc.Item(cc.IndexOf(propertyname)).FileDialogTitle

                _syntaxeditortype = cc.Item(cc.IndexOf(propertyname)).SyntaxEditorSyntax
                _syntaxeditorio = cc.Item(cc.IndexOf(propertyname)).SyntaxEditorIo

                _title = cc.Item(cc.IndexOf(propertyname)).Title

            Catch
            End Try

            ' Each SyntaxType flag set on the entry adds its file extension, so an entry flagged
            ' VB and CSharp allows .vb and .cs.
            If (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.T_SQL) > 0 Then
                _ext.Add(".sql")
            End If

            If (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.VB) > 0 Then
                _ext.Add(".vb")
            End If

            If (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.CSharp) > 0 Then
                _ext.Add(".cs")
            End If

            If (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.JavaScript) > 0 Then
                _ext.Add(".js")
            End If

            If (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.Xml) > 0 Then
                _ext.Add(".xml")
            End If


            If String.IsNullOrEmpty(s_filter) = False Then

                Dim sp As String() = s_filter.Split("|"c)

                ' Filter text alternates description and pattern, so odd indexes hold patterns,
                ' and dropping the first character turns *.sql into .sql. For SQL|*.sql|All|*.*,
                ' index 1 adds .sql unless present, and index 3 gives .*, which is skipped for its
                ' asterisk, as is a multi-pattern entry like *.a;*.b.
                For i As Integer = 1 To sp.Length - 1 Step 2

                    'das wäre dann die Extension
                    Dim txt As String = sp(i).Substring(1)

                    If txt.Contains("*") = False AndAlso
                            _ext.Contains(txt, System.StringComparer.OrdinalIgnoreCase) = False Then

                        _ext.Add(txt)
                    End If
                Next

            End If

            ' Only when the io type is exactly Variable does the display name become the fallback
            ' window title.
            If _syntaxeditorio = SyntaxEditorAttribute.IoType.Variable AndAlso
                    String.IsNullOrEmpty(_title) Then
                _title = cc.Item(cc.IndexOf(propertyname)).DisplayName
            End If


            Dim s_variables As List(Of String) = New List(Of String)

            ' Variables are offered in the editor as %name%, sorted. With no job, the loop throws
            ' and the list stays empty.
            Try
                For Each v As String In currentJob.UsedVariables
                    s_variables.Add($"%{v}%")
                Next
                s_variables.Sort()
            Catch
            End Try


            'Wenn IoType=File, ist die Value ein Dateiname, 
            'der aus der JSON kommt.
            'um das in die Textbox zu laden, brauchen wir aud den Datenpfad, der 
            'aus der Datei kommt

            Dim s_text As String = String.Empty
            Dim s_filename As String = String.Empty

            Dim b_file_exists As Boolean = False
            Try
                ' s_filename keeps the resolved path only if the file exists, or if the path has a
                ' valid name, a folder and an allowed extension; otherwise it is cleared, so the
                ' editor gets no file.
                s_filename = PathCompletion(currentJob, s)
                b_file_exists = IO.File.Exists(s_filename)

                If b_file_exists = False AndAlso
                   Not FileIsValid(s_filename, _ext) Then

                    s_filename = String.Empty
                End If

            Catch
            End Try


            ' For file-backed entries with a value: an existing file is loaded, a missing file
            ' with an allowed extension starts empty or with a template, and any other value is
            ' treated as inline text.
            If (_syntaxeditorio And SyntaxEditorAttribute.IoType.File) > 0 AndAlso 'Datei
                String.IsNullOrEmpty(s) = False Then 'und nichtleer

                If b_file_exists OrElse
                        FileExtensionExists(s, _ext) Then

                    If b_file_exists Then

                        s_text = IO.File.ReadAllText(s_filename)

                    Else
                        ' A template is generated only for the action whose Guid equals this fixed
                        ' key; other actions start with empty text.
                        Dim AutoCodeKey As String = cc.ActionAttribute.Guid
                        If AutoCodeKey = "{47584F47-5688-43AD-B3B4-68481C39A3A2}" Then

                            Dim s_class As String = "ScriptClass"
                            Dim s_sub As String = "Run"

                            ' The ClassName and ClassSub properties of the same action override
                            ' the defaults ScriptClass and Run when they are non-empty.
                            For i As Integer = 0 To cc.Count() - 1
                                Select Case cc(i).Name

                                    Case "ClassName"

                                        If String.IsNullOrEmpty(CType(cc(i).Value, String)) = False Then _
                                            s_class = CType(cc(i).Value, String)

                                    Case "ClassSub"

                                        If String.IsNullOrEmpty(CType(cc(i).Value, String)) = False Then _
                                            s_sub = CType(cc(i).Value, String)
                                End Select

                            Next


                            ' The template language follows both the syntax flag and the value's
                            ' own extension, so a .vb value on a CSharp-only entry gets no
                            ' template.
                            If (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.VB) > 0 AndAlso
                                    IO.Path.GetExtension(s).Equals(".vb", StringComparison.OrdinalIgnoreCase) Then

                                s_text = $"'Automatisch erzeugter Code{vbCrLf}{vbCrLf}Public Class {s_class}{vbCrLf}" _
                                       & $"    Public Sub {s_sub}(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions){vbCrLf}" _
                                       & $"        Dim s As String = context.Variable.Get(""VariablenName""){vbCrLf}    End Sub{vbCrLf}End Class"

                            ElseIf (_syntaxeditortype And SyntaxEditorAttribute.SyntaxType.CSharp) > 0 AndAlso
                                    IO.Path.GetExtension(s).Equals(".cs", StringComparison.OrdinalIgnoreCase) Then

                                s_text = $"// Automatisch erzeugter Code{vbCrLf}{vbCrLf}using System;{vbCrLf}" _
                                       & $"using System.Collections.Generic;{vbCrLf}" _
                                       & $"using System.Diagnostics;{vbCrLf}" _
                                       & $"using System.Globalization;{vbCrLf}" _
                                       & $"using System.IO;{vbCrLf}" _
                                       & $"using System.Linq;{vbCrLf}" _
                                       & $"using System.Reflection;{vbCrLf}" _
                                       & $"using System.Runtime.CompilerServices;{vbCrLf}" _
                                       & $"using System.Security;{vbCrLf}" _
                                       & $"using System.Text;{vbCrLf}" _
                                       & $"using System.Threading.Tasks;{vbCrLf}" _
                                       & $"using Microsoft.VisualBasic;{vbCrLf}{vbCrLf}" _
                                       & $"public class {s_class}{vbCrLf}{{{vbCrLf}" _
                                       & $"    public void {s_sub}(QuateTor.Interfaces.IRunContext context, QuateTor.Interfaces.IRunOptions options){vbCrLf}" _
                                       & $"    {{{vbCrLf}        string s = context.Variable.Get(""VariablenName"")?.ToString();{vbCrLf}    }}{vbCrLf}}}"

                            End If

                        End If

                    End If

                Else
                    s_text = s

                End If

            Else
                s_text = s
            End If

            ' The window receives the text, the variables and the resolved file, plus the dialog
            ' title, filter and job folder for its own file handling.
            Dim sw As New EditorWindow(_syntaxeditortype, _syntaxeditorio, _title, s_text, s_variables,
                                       s_filename, s_title, s_filter, s_path, False)

            Dim frm As Form = Nothing

            ' The first open JobForm becomes the owner of the editor window; if none is open, frm
            ' stays Nothing.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is JobForm Then
                    frm = f
                    Exit For
                End If
            Next

            ' Any result other than Cancel counts as accepted.
            If sw.ShowDialog(frm) <> DialogResult.Cancel Then

                ' Inline case: the text itself becomes the value when the entry is not
                ' file-backed, or when it also allows Variable and the window returned no file.
                If ((_syntaxeditorio And SyntaxEditorAttribute.IoType.File) = 0) OrElse
                     (String.IsNullOrEmpty(sw.File) AndAlso (_syntaxeditorio And SyntaxEditorAttribute.IoType.Variable) > 0) Then

                    value = sw.EditedText
                Else

                    ' A pure File entry with no file from the window needs a target, so a save
                    ' dialog seeded from the old name and job folder is shown. Cancelling it
                    ' leaves the value unchanged and writes nothing.
                    If String.IsNullOrEmpty(sw.File) AndAlso
                       (_syntaxeditorio = SyntaxEditorAttribute.IoType.File) Then

                        'ask for a file to save

                        Dim dialog As SaveFileDialog = New SaveFileDialog()

                        If String.IsNullOrEmpty(s_filename) = False Then _
                            dialog.FileName = IO.Path.GetFileName(s_filename)

                        dialog.Title = s_title
                        dialog.Filter = s_filter
                        dialog.ValidateNames = True

                        ' The job folder takes precedence over the folder of the resolved file.
                        If String.IsNullOrEmpty(s_path) = False Then
                            Try
                                dialog.InitialDirectory = s_path
                            Catch
                            End Try
                        Else
                            If String.IsNullOrEmpty(s_filename) = False Then
                                Try
                                    dialog.InitialDirectory = IO.Path.GetDirectoryName(s_filename)
                                Catch
                                End Try
                            End If
                        End If

                        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                            s_filename = dialog.FileName

                            Try
                                IO.File.WriteAllText(s_filename, sw.EditedText)

                                ' Files directly in the job directory are stored as a bare file name,
                                ' which PathCompletion resolves against the job directory again.
                                ' Example: job directory "C:\Jobs", chosen "C:\Jobs\a.vb" gives
                                ' "a.vb".
                                If String.IsNullOrEmpty(s_path) = False AndAlso
                                        String.Equals(IO.Path.GetDirectoryName(s_filename), s_path, StringComparison.OrdinalIgnoreCase) Then

                                    value = IO.Path.GetFileName(s_filename)

                                Else
                                    value = s_filename

                                End If

                            Catch ex As Exception
                                ' The value is set only after WriteAllText succeeds, so on a write
                                ' error the message is shown and the value stays as it was.
                                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                            End Try
                        End If

                        dialog = Nothing

                    Else
                        ' If the window kept the same file, the stored value (possibly a bare
                        ' name) is left as it was, and only the file contents are rewritten.
                        If s_filename.Equals(sw.File) = False Then

                            s_filename = sw.File

                            ' Same job-folder shortening as in the save-dialog branch.
                            If String.IsNullOrEmpty(s_path) = False AndAlso
                                       String.Equals(IO.Path.GetDirectoryName(s_filename), s_path, StringComparison.OrdinalIgnoreCase) Then
                                value = IO.Path.GetFileName(s_filename)

                            Else
                                value = s_filename

                            End If

                        End If
                        ' The text is written on every accepted edit, even when unchanged. A
                        ' failure is reported in a message box while the value still names the
                        ' file.
                        Try
                            IO.File.WriteAllText(s_filename, sw.EditedText)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                        End Try
                    End If

                End If

            End If

            ' A form shown with ShowDialog is not disposed when it closes, so the window is
            ' released here.
            sw.Dispose()

        End If

        Return CType(value, [String])

    End Function

    ''' <summary>
    ''' True when the path parses, its file name has no invalid characters, it has both an extension
    ''' and a folder part, and the extension is in the list (any extension if the list is empty).
    ''' For example, C:\Jobs\a.vb with .vb passes, while a.vb fails for lack of a folder.
    ''' </summary>
    Private Function FileIsValid(ByVal file As String, fileEditorExtensions As List(Of String)) As Boolean
        Try
            ' GetFullPath serves as a parse check: a malformed path throws, and the Catch returns
            ' False.
            Dim fullFileName As String = IO.Path.GetFullPath(file)
            Dim fileExtension As String = IO.Path.GetExtension(file)

            Dim fileNameWithExtension As String = IO.Path.GetFileName(file)
            For Each c As Char In fileNameWithExtension
                If IO.Path.GetInvalidFileNameChars().Contains(c) Then Return False
            Next

            Dim directoryOnly As String = IO.Path.GetDirectoryName(file)

            If fileEditorExtensions.Count > 0 AndAlso
                fileEditorExtensions.Contains(fileExtension, System.StringComparer.OrdinalIgnoreCase) = False Then
                Return False
            End If

            If String.IsNullOrEmpty(fileExtension) OrElse String.IsNullOrEmpty(directoryOnly) Then Return False

            Return True
        Catch
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Case-insensitive suffix test after trimming trailing blanks; an empty list gives False.
    ''' </summary>
    Private Function FileExtensionExists(file As String, fileextensions As List(Of String)) As Boolean

        Return fileextensions _
            .Where(Function(e) _
                       file.TrimEnd().EndsWith(e, StringComparison.OrdinalIgnoreCase)) _
            .Any()

    End Function
    ''' <summary>
    ''' Resolves a property path against the job file's folder. Any exception, including one from a
    ''' missing job, returns the path unchanged.
    ''' </summary>
    Private Function PathCompletion(jobItem As Job, path As String) As String

        Dim result As String = path

        Try
            Dim JobFile As String = jobItem.JobFile
            If String.IsNullOrEmpty(JobFile) = False AndAlso
                String.IsNullOrEmpty(path) = False Then

                ' GetPathRoot yields an empty string for relative paths and a single backslash for
                ' root-relative ones, and both are joined to the job folder. With job
                ' C:\Jobs\x.job, lib\a.vb becomes C:\Jobs\lib\a.vb and \a.vb becomes C:\Jobs\a.vb.
                If IO.Path.GetPathRoot(path).Length <= 1 Then
                    result = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(JobFile), path.TrimStart("\"c)))

                ElseIf IO.Directory.Exists(IO.Path.GetDirectoryName(path)) = False Then

                    'Single CMD case
                    'Check if the file came from .JOB dir ? 
                    Dim potential_path As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(JobFile), IO.Path.GetFileName(path)))

                    ' An absolute path whose folder does not exist is replaced by the same file
                    ' name in the job folder, only if that file exists there; D:\Old\a.vb becomes
                    ' C:\Jobs\a.vb.
                    If IO.File.Exists(potential_path) Then
                        result = potential_path
                    End If

                End If
            End If

        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Modal style gives the ellipsis button that opens the editor window; without an instance, the
    ''' base style applies.
    ''' </summary>
    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If (context IsNot Nothing) And (context.Instance IsNot Nothing) Then
            ' Display ellipses when user can edit Me.
            Return UITypeEditorEditStyle.Modal
        End If

        Return MyBase.GetEditStyle(context)
    End Function
End Class

End Namespace
