Imports System.Reflection
Imports DevComponents.AdvTree
Imports ViewBox.Admin

''' <summary>Drives the admin as a user's clicks reach it: private handlers and fields by name; modal
''' windows are answered by a timer.</summary>
Friend Module Ui

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Function Field(Of T)(target As Object, name As String) As T
        Dim f = target.GetType().GetField(name, Flags)
        If f Is Nothing Then f = target.GetType().GetField("_" & name, Flags)
        Return CType(f.GetValue(target), T)
    End Function

    Public Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethods(Flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    ''' <summary>Clicks a menu item or button of the form by its field name.</summary>
    Public Sub Click(target As Object, name As String)
        Field(Of Object)(target, name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Sets a property in the grid as an edit in it does and raises the grid's PropertyValueChanged.</summary>
    Public Sub SetProperty(grid As PropertyGrid, name As String, value As Object)
        Dim item = GridItem(grid, name)
        Dim old = item.Value
        item.PropertyDescriptor.SetValue(grid.SelectedObject, value)
        Invoke(grid, "OnPropertyValueChanged", New PropertyValueChangedEventArgs(item, old))
    End Sub

    Public Function GridItem(grid As PropertyGrid, name As String) As GridItem
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing : root = root.Parent : End While
        Return Items(root).First(Function(i) i.PropertyDescriptor IsNot Nothing AndAlso i.PropertyDescriptor.Name = name)
    End Function

    Private Iterator Function Items(item As GridItem) As IEnumerable(Of GridItem)
        Yield item
        For Each c As GridItem In item.GridItems
            For Each x In Items(c) : Yield x : Next
        Next
    End Function

    Private ReadOnly ConfigFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA", "ViewBox", "ViewBox.config")

    ''' <summary>The text of ViewBox.config, Nothing when it is missing.</summary>
    Public Function ReadConfig() As String
        Return If(IO.File.Exists(ConfigFile), IO.File.ReadAllText(ConfigFile), Nothing)
    End Function

    ''' <summary>Puts back a text of ReadConfig (Nothing: no file).</summary>
    Public Sub WriteConfig(text As String)
        If text Is Nothing Then IO.File.Delete(ConfigFile) Else IO.File.WriteAllText(ConfigFile, text)
    End Sub

    Public Function Open() As AdminForm
        ViewBoxDb.Init()
        Dim form As New AdminForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Public Function Tree(form As AdminForm) As AdvTree
        Return Field(Of AdvTree)(form, "atSources")
    End Function

    ''' <summary>Selects the node found by its path of texts from the tree's root.</summary>
    Public Function [Select](form As AdminForm, ParamArray path As String()) As Node
        Dim nodes = Tree(form).Nodes
        Dim n As Node = Nothing
        For Each p In path
            n = nodes.Cast(Of Node).Single(Function(x) x.Text = p)
            nodes = n.Nodes
        Next
        Tree(form).SelectedNode = n
        Application.DoEvents()
        Return n
    End Function

    ''' <summary>Answers each modal window as it opens: handle gets it and its text (the message of a
    ''' message box) and returns True when it answered it; else it is closed with defaultAnswer.</summary>
    Public Function Answer(seen As List(Of String), handle As Func(Of Form, String, Boolean), Optional defaultAnswer As DialogResult = DialogResult.Yes) As Timer
        Dim handled As New HashSet(Of Form)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               handled.RemoveWhere(Function(x) Not x.Visible)
                               For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible AndAlso handled.Add(x)).ToList()
                                   Dim text = String.Join(" ", d.Controls.Cast(Of Control).Where(Function(c) TypeOf c Is Label).Select(Function(c) c.Text)) &
                                              String.Join(" ", d.GetType().GetFields(Flags).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(d))))
                                   seen.Add(d.Text & ": " & text)
                                   Dim f = d
                                   f.BeginInvoke(Sub()
                                                     Try
                                                         If Not handle(f, text) Then f.DialogResult = defaultAnswer
                                                     Catch ex As Exception
                                                         Console.WriteLine("HANDLER " & ex.ToString())
                                                     End Try
                                                 End Sub)
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

End Module

''' <summary>Stands where the property grid hands an editor its context and drop-down service: the
''' drop-down's list is kept and the entry named Choice picked.</summary>
Friend Class DropDown
    Implements ComponentModel.ITypeDescriptorContext, Windows.Forms.Design.IWindowsFormsEditorService

    Public Items As String()
    Public Choice As String

    ''' <summary>Opens the editor of the grid's property name and picks choice, as the grid does.</summary>
    Public Shared Function Pick(grid As PropertyGrid, name As String, choice As String) As DropDown
        Dim d As New DropDown With {.Choice = choice, .Instance = grid.SelectedObject, .PropertyDescriptor = GridItem(grid, name).PropertyDescriptor}
        Dim editor = CType(d.PropertyDescriptor.GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
        SetProperty(grid, name, editor.EditValue(d, d, d.PropertyDescriptor.GetValue(d.Instance)))
        Return d
    End Function

    Public Property Instance As Object Implements ComponentModel.ITypeDescriptorContext.Instance
    Public Property PropertyDescriptor As ComponentModel.PropertyDescriptor Implements ComponentModel.ITypeDescriptorContext.PropertyDescriptor
    Public ReadOnly Property Container As ComponentModel.IContainer Implements ComponentModel.ITypeDescriptorContext.Container
    Public Sub OnComponentChanged() Implements ComponentModel.ITypeDescriptorContext.OnComponentChanged
    End Sub
    Public Function OnComponentChanging() As Boolean Implements ComponentModel.ITypeDescriptorContext.OnComponentChanging
        Return True
    End Function
    Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
        Return Me
    End Function
    Public Sub DropDownControl(control As Control) Implements Windows.Forms.Design.IWindowsFormsEditorService.DropDownControl
        Dim list = CType(control, ListBox)
        Items = list.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray()
        list.SelectedIndex = Array.IndexOf(Items, Choice)
    End Sub
    Public Sub CloseDropDown() Implements Windows.Forms.Design.IWindowsFormsEditorService.CloseDropDown
    End Sub
    Public Function ShowDialog(dialog As Form) As DialogResult Implements Windows.Forms.Design.IWindowsFormsEditorService.ShowDialog
        Return DialogResult.Cancel
    End Function
End Class
