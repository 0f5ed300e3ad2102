' Backs an editor window that shows the parameters of article XML files as a tree of WPF input
' controls and keeps the entered values in a shared list. The constructor loads the article files,
' fetches control styles from a window's resources and picks an initial article. Selecting an
' article runs BuildTree, which reads units and parameters from the XML, turns each element into a
' parameter model through TraverseXml and GetXmlNodeAsViewModel, overlays previously stored values
' and then creates bound controls in TraverseNodeDataList. Parameter values are stored as
' invariant-culture strings and converted to and from the current culture by GetDisplayValue and
' SetValue, which also check the min and max bounds. Switching articles first writes the current
' tree's values back through WriteValues, so parameters with the same name and alias carry over to
' the next article.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports DPS.FrameWork.MVVM.ModelBase
Imports DPS.FrameWork.MVVM.ViewModelBase
Imports QuateTor.Interfaces
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace SWOODCenter.Editor

    ''' <summary>
    ''' View model for the editor window; TreeList is rebuilt on each article change, and the
    ''' UiElement field of each of its nodes holds the control the view displays.
    ''' </summary>
    Public Class EditorViewModel
        Inherits ViewModel

#Region "Properties"

        ''' <summary>
        ''' Top-level nodes of the parameter tree; BuildTree clears and refills this collection
        ''' rather than replacing it, so the same instance stays bound.
        ''' </summary>
        Private _TreeList As New ObservableCollection(Of NodeViewModel)
        Public ReadOnly Property TreeList As ObservableCollection(Of NodeViewModel)
            Get
                Return _TreeList
            End Get
        End Property

        ''' <summary>
        ''' Loaded articles, one per distinct name compared case-insensitively, filled once by
        ''' ReadArticles.
        ''' </summary>
        Private _Articles As New ObservableCollection(Of Article)
        Public ReadOnly Property Articles As ObservableCollection(Of Article)
            Get
                Return _Articles
            End Get
        End Property

        Private _selectedArticle As Article = Nothing
        ''' <summary>
        ''' Going from no selection to an article builds the tree directly, while replacing an
        ''' existing selection asks for confirmation first. If the user declines, the field is
        ''' unchanged but SelectedArticle is still announced as changed, so a bound selector reads
        ''' the old article back. Assigning the article that is already selected does nothing.
        ''' </summary>
        Public Property SelectedArticle As Article
            Get
                Return _selectedArticle
            End Get
            Set(value As Article)
                If _selectedArticle Is Nothing Then
                    _selectedArticle = value
                    BuildTree()
                    OnPropertyChanged("SelectedArticle")
                Else
                    If _selectedArticle IsNot value Then
                        If MsgBox("Wollen Sie wirklich den Artikel ändern?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                            _selectedArticle = value
                            ' Runs after the field is replaced but before BuildTree, while
                            ' TreeList still holds the previous article's nodes, so the old values
                            ' are saved into Values and can prefill matching parameters of the new
                            ' article.
                            WriteValues()
                            BuildTree()
                        End If
                        OnPropertyChanged("SelectedArticle")
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Control styles keyed by resource name; TraverseNodeDataList looks up all six names, so
        ''' the constructor must load them before any tree is built.
        ''' </summary>
        Private _Styles As New Dictionary(Of String, Style)
        Private ReadOnly Property Styles As Dictionary(Of String, Style)
            Get
                Return _Styles
            End Get
        End Property

        ''' <summary>
        ''' Stored parameter values matched by name and alias; BuildTree reads them to prefill
        ''' parameters and WriteValues adds to and updates this list.
        ''' </summary>
        Private Property Values As List(Of DataValue)
        ''' <summary>
        ''' Parameter names in preferred display order, handed to NameSortComparer.
        ''' </summary>
        Private Property ParameterSort As List(Of String)

        ''' <summary>
        ''' Set by BuildTree to the selected article's name.
        ''' </summary>
        Public Property Name As String = String.Empty
        Public Property Title As String = String.Empty

        ''' <summary>
        ''' Run context passed to each Article so load failures can be logged.
        ''' </summary>
        Private Property Context As IRunContext = Nothing

        Private _OK As Boolean = False
        Public Property OK As Boolean
            Get
                Return _OK
            End Get
            Set(value As Boolean)
                _OK = value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Leaves everything empty; no articles, styles or tree are loaded.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The order matters: Context must be set before ReadArticles so load errors can be logged,
        ''' and Styles must be filled before SelectedArticle is assigned, because that setter builds
        ''' the tree and the controls need those styles.
        ''' </summary>
        Friend Sub New(data As SwoodCenterEditorWindowData)
            Context = data.Context

            Values = data.Values
            ParameterSort = data.ParameterSort

            ReadArticles(data.Articles)

            Dim styleLst As New List(Of String) From {"GridTextBlockStyle", "GridTextBoxStyle",
                                                       "GridCheckBoxStyle", "GridComboBoxStyle",
                                                       "GridStackPanelStyle", "GridRadioButtonStyle"}
            ' A window instance is created here only to read its resource dictionary.
            Dim window As New SwoodCenterEditorWindow
            For Each styleName As String In styleLst
                Styles.Add(styleName, DirectCast(window.Resources(styleName), Style))
            Next

            ' Preselects the article whose name matches data.Article ignoring case; with no match
            ' the selection stays Nothing and the fallback below may apply.
            If Not String.IsNullOrEmpty(data.Article) Then
                SelectedArticle = Articles.Where(Function(a) a.Name.Equals(data.Article, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            End If

            ' With exactly one loaded article and no named match, that article is selected;
            ' otherwise the editor opens with an empty tree.
            If SelectedArticle Is Nothing AndAlso Articles.Count = 1 Then
                SelectedArticle = Articles.First
            End If
        End Sub

#End Region


#Region "Private"
        ''' <summary>
        ''' Saves the value of every parameter node into Values; group nodes are left out by
        ''' GetFlatList(False). An entry with the same name and alias, compared case-insensitively,
        ''' is updated, otherwise a new entry is added. With an empty tree nothing changes.
        ''' </summary>
        Private Sub WriteValues()
            For Each node In GetFlatList(False)
                Dim value = Values.Where(Function(v) v.Name.Equals(node.Parameter.Name, StringComparison.OrdinalIgnoreCase) AndAlso
                                         v.Alias.Equals(node.Parameter.Alias, StringComparison.OrdinalIgnoreCase)).FirstOrDefault

                If value Is Nothing Then
                    Values.Add(New DataValue() With {
                               .Alias = node.Parameter.Alias,
                               .Name = node.Parameter.Name,
                               .Value = node.Parameter.Value})
                Else
                    value.Value = node.Parameter.Value
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds TreeList from the selected article's XML in four steps: read units, build and
        ''' sort the parameter model, overlay stored values, then create the controls. The controls
        ''' come last so their bindings start from the overlaid values. With no selection or an
        ''' empty document the tree is just cleared.
        ''' </summary>
        Private Sub BuildTree()
            TreeList.Clear()
            If SelectedArticle IsNot Nothing Then
                If (SelectedArticle.Document.HasChildNodes) Then
                    Name = SelectedArticle.Name
                    ' The article element is looked up under the document's first child node;
                    ' without it the tree stays empty.
                    Dim article As Xml.XmlNode = SelectedArticle.Document.ChildNodes(0).SelectSingleNode("article")
                    If article IsNot Nothing Then
                        ' Starts from mm and Grad; the units element's attributes replace these
                        ' only when present and non-empty.
                        Dim units As New ClassUnits()
                        Dim unitsElem As Xml.XmlNode = article.SelectSingleNode("units")
                        If unitsElem IsNot Nothing Then
                            Dim element As Xml.XmlElement = TryCast(unitsElem, Xml.XmlElement)
                            Dim sValue As String = element.GetAttribute("lengthunits")
                            If Not String.IsNullOrEmpty(sValue) Then
                                units.Length = sValue
                            End If

                            sValue = element.GetAttribute("angleunits")
                            If Not String.IsNullOrEmpty(sValue) Then
                                ' The XML unit deg is shown as Grad °; any other angle unit is
                                ' shown as written.
                                If sValue = "deg" Then
                                    units.Angle = "Grad °"
                                Else
                                    units.Angle = sValue
                                End If
                            End If
                        End If

                        Dim parameters As Xml.XmlNode = article.SelectSingleNode("parameters")
                        If parameters IsNot Nothing Then
                            ' A temporary root collects the top-level parameters; only its
                            ' children go into TreeList, so the root itself is never shown.
                            Dim root = New NodeViewModel
                            TraverseXml(parameters, root, units)

                            For Each node In root.ChildNodes
                                TreeList.Add(node)
                            Next
                        End If

                        ' Overlays stored values onto parameter nodes by name and alias, ignoring
                        ' case; parameters with no stored value keep the default from the XML.
                        Dim flatList = GetFlatList(False)
                        For Each node In flatList
                            Dim val = Values.Where(Function(v) v.Name.Equals(node.Parameter.Name, StringComparison.OrdinalIgnoreCase) AndAlso
                                                  v.Alias.Equals(node.Parameter.Alias, StringComparison.OrdinalIgnoreCase)).FirstOrDefault

                            If val IsNot Nothing Then
                                node.Parameter.Value = val.Value
                            End If
                        Next

                        TraverseNodeDataList(TreeList)
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Adds the children of node to parent: first all non-object elements as parameters, sorted
        ''' by NameSortComparer, then each object element in document order as a group node,
        ''' recursing into it. Children that are not elements, such as text or comments, yield
        ''' Nothing and are skipped. Example: children string B, object G, length A with an empty
        ''' sort list give A, B, then G with its own contents.
        ''' </summary>
        Private Sub TraverseXml(node As Xml.XmlNode, parent As NodeViewModel, units As ClassUnits)
            'Bei gruppen alle subknoten die keine Gruppen sind
            Dim lst As New List(Of NodeViewModel)
            ' Cast and Select turn the untyped child list into XmlNode values so that object
            ' children can be filtered out by name.
            For Each subnode As Xml.XmlNode In node.ChildNodes.Cast(Of Object).Select(Function(n) DirectCast(n, Xml.XmlNode)).Where(Function(n) Not n.Name.Equals("object"))
                Dim child = GetXmlNodeAsViewModel(subnode, units)
                If child IsNot Nothing Then
                    lst.Add(child)
                End If
            Next
            ' Sorting covers only these parameter nodes; the group nodes appended afterwards keep
            ' document order.
            lst.Sort(New NameSortComparer(ParameterSort))
            For Each child In lst
                parent.ChildNodes.Add(child)
            Next

            ' SelectNodes with a plain name matches only direct child elements named object, so
            ' deeper objects are reached through the recursion.
            For Each subnode As Xml.XmlNode In node.SelectNodes("object")
                Dim child = GetXmlNodeAsViewModel(subnode, units)
                If child IsNot Nothing Then
                    parent.ChildNodes.Add(child)
                    TraverseXml(subnode, child, units)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Maps one XML element to a node: object elements become group nodes carrying only name
        ''' and alias, and every other element becomes a parameter. Its value type comes from the
        ''' element name (string, length, angle, boolean, integer; any other name stays String), and
        ''' its control model is chosen from that type and from any possiblevalue children.
        ''' Non-element nodes return Nothing.
        ''' </summary>
        Private Function GetXmlNodeAsViewModel(node As Xml.XmlNode, units As ClassUnits) As NodeViewModel
            Dim element As Xml.XmlElement = TryCast(node, Xml.XmlElement)
            If element IsNot Nothing Then
                Dim unit As String = String.Empty
                Dim valueType As IParameter.ValueTypeEnum = IParameter.ValueTypeEnum.String

                ' GetAttribute gives an empty string for an absent attribute, and SetValue treats
                ' an empty bound as no limit.
                Dim minValue As String = element.GetAttribute("minvalue")
                Dim maxValue As String = element.GetAttribute("maxvalue")

                Select Case node.Name
                    Case "object"
                        Return New NodeViewModel With {
                            .Parameter = New EditorViewModel.Node With {
                                .Name = element.GetAttribute("name"),
                                .Alias = element.GetAttribute("alias")
                                }
                            }
                    Case "string"
                        valueType = IParameter.ValueTypeEnum.String
                    Case "length"
                        valueType = IParameter.ValueTypeEnum.Double
                        unit = units.Length
                    Case "angle"
                        valueType = IParameter.ValueTypeEnum.Double
                        unit = units.Angle
                        ' Angles get the bounds 0 to 360 when the XML gives none; bounds given
                        ' explicitly are kept.
                        If String.IsNullOrEmpty(minValue) Then minValue = "0"
                        If String.IsNullOrEmpty(maxValue) Then maxValue = "360"
                    Case "boolean"
                        valueType = IParameter.ValueTypeEnum.Boolean
                    Case "integer"
                        valueType = IParameter.ValueTypeEnum.Integer
                End Select

                Dim lst As New List(Of String)
                ' Each possiblevalue child contributes its value attribute as one list item, in
                ' document order.
                For Each value As Xml.XmlElement In node.SelectNodes("possiblevalue")
                    lst.Add(value.GetAttribute("value"))
                Next

                ' Free input stays on unless the attribute is exactly false; a missing attribute
                ' or other text such as False keeps it on.
                Dim freeinput As Boolean = Not element.GetAttribute("freeinput").Equals("false")
                Dim data As IParameter = Nothing

                ' Boolean gives a CheckBox, a list of possible values gives a ComboBox (possibly
                ' turned into RadioButtons below), and anything else gives a TextBox carrying the
                ' bounds.
                If valueType = IParameter.ValueTypeEnum.Boolean Then
                    data = New CheckBox() With {.Value = element.GetAttribute("value")}
                ElseIf lst.Count > 0 Then
                    Dim combo = New ComboBox() With {.Items = lst, .Editable = freeinput, .MinValue = minValue, .MaxValue = maxValue}
                    data = combo
                    Dim val As String = element.GetAttribute("value")

                    ' The default is taken as-is if it is literally one of the items; otherwise
                    ' numeric types look for an item that parses to the same number, so the combo
                    ' shows the list's own spelling.
                    If lst.Contains(val) Then
                        combo.Value = val
                    Else
                        Select Case valueType
                            Case IParameter.ValueTypeEnum.Integer
                                Dim x As Integer = 0
                                ' Example: default 05 with items 5 and 10 parses to 5 and selects
                                ' the item 5. Exit Select leaves both the loop and the Select at
                                ' the first match; with no match Value stays empty.
                                If Integer.TryParse(val, NumberStyles.Any, CultureInfo.InvariantCulture, x) Then
                                    For Each s As String In lst
                                        Dim y As Integer = 0
                                        If Integer.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, y) AndAlso y.Equals(x) Then
                                            combo.Value = s
                                            Exit Select
                                        End If
                                    Next
                                End If
                            Case IParameter.ValueTypeEnum.Double
                                Dim x As Double = 0
                                If Double.TryParse(val, NumberStyles.Any, CultureInfo.InvariantCulture, x) Then
                                    ' Only the default is rounded to four decimals before
                                    ' comparing; items are compared exactly as parsed. Example:
                                    ' default 2.00001 rounds to 2 and matches an item 2, but an
                                    ' item 2.00001 would not match it.
                                    x = Math.Round(x, 4)
                                    For Each s As String In lst
                                        Dim y As Double = 0
                                        If Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, y) AndAlso y.Equals(x) Then
                                            combo.Value = s
                                            Exit Select
                                        End If
                                    Next
                                End If
                            Case IParameter.ValueTypeEnum.Decimal
                                Dim x As Decimal = 0
                                If Decimal.TryParse(val, NumberStyles.Any, CultureInfo.InvariantCulture, x) Then
                                    x = Math.Round(x, 4)
                                    For Each s As String In lst
                                        Dim y As Decimal = 0
                                        If Decimal.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, y) AndAlso y.Equals(x) Then
                                            combo.Value = s
                                            Exit Select
                                        End If
                                    Next
                                End If
                        End Select
                    End If

                    ' A fixed list of at most five string choices is shown as radio buttons
                    ' instead; the combo is dropped except for the value it matched, which is
                    ' empty if the default was not in the list.
                    If Not freeinput AndAlso valueType = IParameter.ValueTypeEnum.String AndAlso lst.Count <= 5 Then
                        data = New RadioButtons() With {.Items = lst, .Value = combo.Value}
                    End If
                Else
                    data = New TextBox With {.Value = element.GetAttribute("value"), .MinValue = minValue, .MaxValue = maxValue}
                End If

                ' Common fields are copied to whichever model was chosen. A unit goes on its own
                ' line after the description, e.g. description Width with unit mm gives Width, a
                ' line break, then Einheit: mm.
                If data IsNot Nothing Then
                    data.Name = element.GetAttribute("name")
                    data.Alias = element.GetAttribute("alias")
                    data.ToolTip = element.GetAttribute("description")
                    data.ValueType = valueType
                    If Not String.IsNullOrEmpty(unit) Then
                        If Not String.IsNullOrEmpty(data.ToolTip) Then
                            data.ToolTip += vbNewLine
                        End If
                        data.ToolTip += String.Format("Einheit: {0}", unit)
                    End If

                    Return New NodeViewModel With {.Parameter = data}
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Creates one WPF control per parameter node, binds it to the node's model and stores it
        ''' in node.UiElement; group nodes get no control and are recursed into instead. The style
        ''' lookups throw KeyNotFoundException if a name was not loaded.
        ''' </summary>
        Private Sub TraverseNodeDataList(list As ObservableCollection(Of NodeViewModel))
            Dim textBlckStyle As Style = Styles("GridTextBlockStyle")
            Dim textBoxStyle As Style = Styles("GridTextBoxStyle")
            Dim checkBoxStyle As Style = Styles("GridCheckBoxStyle")
            Dim comboBoxStyle As Style = Styles("GridComboBoxStyle")
            Dim stackPanelStyle As Style = Styles("GridStackPanelStyle")
            Dim radioButtonStyle As Style = Styles("GridRadioButtonStyle")

            For Each node In list
                Dim data = node.Parameter
                Dim ui As UIElement = Nothing

                Select Case True
                    Case TypeOf data Is TextBox
                        Dim txtbox As New System.Windows.Controls.TextBox With {.Style = textBoxStyle}
                        txtbox.ToolTip = If(String.IsNullOrEmpty(data.ToolTip), Nothing, data.ToolTip)
                        ' TwoWay with LostFocus: the text passes through DisplayValue and SetValue
                        ' only when the box loses focus, and a rejected entry re-announces
                        ' DisplayValue so the box shows the stored value again.
                        Dim b As New Binding("DisplayValue") With {.Source = data, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.LostFocus}
                        txtbox.SetBinding(System.Windows.Controls.TextBox.TextProperty, b)
                        ui = txtbox
                    Case TypeOf data Is CheckBox
                        Dim chkbox As New System.Windows.Controls.CheckBox With {.Style = checkBoxStyle}
                        chkbox.ToolTip = If(String.IsNullOrEmpty(data.ToolTip), Nothing, data.ToolTip)
                        ' Binds straight to Checked; the true and false strings are derived from
                        ' Checked whenever Value is read.
                        Dim b As New Binding("Checked") With {.Source = data, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged}
                        chkbox.SetBinding(Primitives.ToggleButton.IsCheckedProperty, b)
                        ui = chkbox
                    Case TypeOf data Is ComboBox
                        Dim cmbbox As New System.Windows.Controls.ComboBox With {.Style = comboBoxStyle, .ToolTip = If(String.IsNullOrEmpty(data.ToolTip), Nothing, data.ToolTip)}
                        Dim b1 As New Binding("DisplayValue") With {.Source = data, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.LostFocus}
                        ' An editable combo binds its text to DisplayValue, so typed entries are
                        ' parsed and bounds-checked by SetValue; a non-editable one binds
                        ' SelectedValue to Value, storing the chosen item string unchanged.
                        If DirectCast(data, ComboBox).Editable Then
                            cmbbox.IsEditable = True
                            cmbbox.SetBinding(System.Windows.Controls.ComboBox.TextProperty, b1)
                        Else
                            cmbbox.SetBinding(Primitives.Selector.SelectedValueProperty, New Binding("Value") With {.Source = data, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.LostFocus})
                        End If

                        ' Items is a plain list bound one way, so it is read when the binding is
                        ' set up.
                        Dim b2 As New Binding("Items") With {.Source = data, .Mode = BindingMode.OneWay}
                        cmbbox.SetBinding(ItemsControl.ItemsSourceProperty, b2)
                        ui = cmbbox
                    Case TypeOf data Is RadioButtons
                        Dim panel As New StackPanel With {.Orientation = Orientation.Vertical, .Style = stackPanelStyle, .ToolTip = If(String.IsNullOrEmpty(data.ToolTip), Nothing, data.ToolTip)}
                        For Each s As String In DirectCast(data, RadioButtons).Items
                            ' Each button binds DisplayValue with its own item string as converter
                            ' parameter: it shows checked when the value equals that string, and
                            ' checking it writes that string back.
                            Dim radiobtn As New RadioButton With {.Content = s, .IsChecked = s.Equals(data.Value), .Style = radioButtonStyle}
                            Dim radioBinding As New Binding("DisplayValue") With {.Source = data, .ConverterParameter = s, .Converter = New RadioButtons.RadioBoolToStringConverter}
                            radiobtn.SetBinding(Primitives.ToggleButton.IsCheckedProperty, radioBinding)
                            panel.Children.Add(radiobtn)
                        Next

                        ui = panel
                    ' Group nodes get no control; their children are processed recursively.
                    Case TypeOf data Is EditorViewModel.Node
                        TraverseNodeDataList(node.ChildNodes)
                End Select

                If ui IsNot Nothing Then
                    node.UiElement = ui
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the tree in depth-first order, each node before its children. Example: group G1
        ''' holding a and group G2 with b, followed by c, gives a, b, c without group nodes and G1,
        ''' a, G2, b, c with them.
        ''' </summary>
        Public Function GetFlatList(withGroupNodes As Boolean) As List(Of NodeViewModel)
            Return BuildFlatList(TreeList, withGroupNodes)
        End Function

        Private Function BuildFlatList(list As ObservableCollection(Of NodeViewModel), withGroupNodes As Boolean) As List(Of NodeViewModel)
            Dim newlst As New List(Of NodeViewModel)
            For Each item As NodeViewModel In list
                ' Group nodes are left out when withGroupNodes is False, but their children are
                ' still visited.
                If withGroupNodes OrElse Not TypeOf (item.Parameter) Is Node Then
                    newlst.Add(item)
                End If

                If item.ChildNodes.Count > 0 Then
                    Dim lst = BuildFlatList(item.ChildNodes, withGroupNodes)
                    If lst.Count > 0 Then
                        newlst.AddRange(lst)
                    End If
                End If
            Next

            Return newlst
        End Function

        ''' <summary>
        ''' Parses text typed in the current culture, checks it against MinValue and MaxValue read
        ''' in invariant culture, and stores it in invariant culture. It returns False without
        ''' changing Value when parsing fails or the number is out of range, and callers then
        ''' re-announce DisplayValue so the control reverts. Example under de-DE: 12,5 for a Double
        ''' with bounds 0 and 100 stores 12.5, while 150 returns False. An empty or unparsable bound
        ''' is not checked.
        ''' </summary>
        Private Shared Function SetValue(data As IParameter, value As String) As Boolean
            Dim invCultInfo As CultureInfo = CultureInfo.InvariantCulture
            Dim culture As CultureInfo = CultureInfo.CurrentCulture

            ' Empty input for Double or Integer becomes the minimum, but only when both bounds are
            ' set; with a bound missing Value is left as it was. Example: an angle with the
            ' default bounds 0 and 360 that is cleared becomes 0. Other types, Decimal included,
            ' store the empty string.
            If String.IsNullOrEmpty(value) Then
                Select Case data.ValueType
                    Case IParameter.ValueTypeEnum.Double
                        If Not String.IsNullOrEmpty(data.MinValue) AndAlso Not String.IsNullOrEmpty(data.MaxValue) Then
                            data.Value = Val(data.MinValue).ToString(invCultInfo)
                        End If
                    Case IParameter.ValueTypeEnum.Integer
                        If Not String.IsNullOrEmpty(data.MinValue) AndAlso Not String.IsNullOrEmpty(data.MaxValue) Then
                            ' Val reads the bound with a period as decimal separator, and CLng
                            ' rounds half to even, e.g. 2.5 gives 2 and 3.5 gives 4.
                            data.Value = CLng(Val(data.MinValue)).ToString(invCultInfo)
                        End If
                    Case Else
                        data.Value = value
                End Select
            Else
                Select Case data.ValueType
                    Case IParameter.ValueTypeEnum.Double
                        Dim dValue As Double
                        If Not Double.TryParse(value, NumberStyles.Any, culture, dValue) Then
                            Return False
                        Else
                            Dim minValue As Double = 0
                            If Not String.IsNullOrEmpty(data.MinValue) AndAlso Double.TryParse(data.MinValue, NumberStyles.Any, invCultInfo, minValue) AndAlso dValue < minValue Then
                                Return False
                            End If

                            Dim maxValue As Double = 0
                            If Not String.IsNullOrEmpty(data.MaxValue) AndAlso Double.TryParse(data.MaxValue, NumberStyles.Any, invCultInfo, maxValue) AndAlso dValue > maxValue Then
                                Return False
                            End If

                            data.Value = dValue.ToString(invCultInfo)
                        End If
                    Case IParameter.ValueTypeEnum.Decimal
                        Dim dValue As Decimal
                        If Not Decimal.TryParse(value, NumberStyles.Any, culture, dValue) Then
                            Return False
                        Else
                            Dim minValue As Decimal = 0
                            If Not String.IsNullOrEmpty(data.MinValue) AndAlso Decimal.TryParse(data.MinValue, NumberStyles.Any, invCultInfo, minValue) AndAlso dValue < minValue Then
                                Return False
                            End If

                            Dim maxValue As Decimal = 0
                            If Not String.IsNullOrEmpty(data.MaxValue) AndAlso Decimal.TryParse(data.MaxValue, NumberStyles.Any, invCultInfo, maxValue) AndAlso dValue > maxValue Then
                                Return False
                            End If

                            data.Value = dValue.ToString(invCultInfo)
                        End If
                    Case IParameter.ValueTypeEnum.Integer
                        Dim iValue As Integer
                        If Not Integer.TryParse(value, NumberStyles.Any, culture, iValue) Then
                            Return False
                        Else
                            Dim minValue As Integer = 0
                            If Not String.IsNullOrEmpty(data.MinValue) AndAlso Integer.TryParse(data.MinValue, NumberStyles.Any, invCultInfo, minValue) AndAlso iValue < minValue Then
                                Return False
                            End If

                            Dim maxValue As Integer = 0
                            If Not String.IsNullOrEmpty(data.MaxValue) AndAlso Integer.TryParse(data.MaxValue, NumberStyles.Any, invCultInfo, maxValue) AndAlso iValue > maxValue Then
                                Return False
                            End If

                            data.Value = iValue.ToString(invCultInfo)
                        End If
                    Case Else
                        data.Value = value
                End Select
            End If

            Return True
        End Function

        ''' <summary>
        ''' Converts the stored invariant-culture value to the current culture, e.g. 12.5 shows as
        ''' 12,5 under de-DE. A numeric value that does not parse shows as 0, an empty value as an
        ''' empty string, and other types are returned unchanged.
        ''' </summary>
        Private Shared Function GetDisplayValue(data As IParameter) As String
            If Not String.IsNullOrEmpty(data.Value) Then
                Dim invCultInfo As CultureInfo = CultureInfo.InvariantCulture
                Dim culture As CultureInfo = CultureInfo.CurrentCulture
                Select Case data.ValueType
                    Case IParameter.ValueTypeEnum.Double
                        Dim iValue As Double = 0
                        If Double.TryParse(data.Value, NumberStyles.Any, invCultInfo, iValue) Then
                            Return iValue.ToString(culture)
                        Else
                            Return (0.0).ToString(culture)
                        End If
                    Case IParameter.ValueTypeEnum.Decimal
                        Dim iValue As Decimal = 0
                        If Decimal.TryParse(data.Value, NumberStyles.Any, invCultInfo, iValue) Then
                            Return iValue.ToString(culture)
                        Else
                            Return Decimal.Zero.ToString(culture)
                        End If
                    Case IParameter.ValueTypeEnum.Integer
                        Dim iValue As Integer = 0
                        If Integer.TryParse(data.Value, NumberStyles.Any, invCultInfo, iValue) Then
                            Return iValue.ToString(culture)
                        Else
                            Return (0).ToString(culture)
                        End If
                    Case Else
                        Return data.Value
                End Select
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' Loads each path as an Article and keeps only those whose Document loaded; an article
        ''' whose name equals an earlier one, ignoring case, is dropped, so the first wins.
        ''' </summary>
        Private Sub ReadArticles(lst As List(Of String))
            For Each s As String In lst
                Dim articleVM As New Article(s, Context)
                If articleVM.Document IsNot Nothing AndAlso Not Articles.Where(Function(a) a.Name.Equals(articleVM.Name, StringComparison.OrdinalIgnoreCase)).Any Then
                    Articles.Add(articleVM)
                End If
            Next
        End Sub

#End Region

#Region "NestedTypes"

        ''' <summary>
        ''' Orders parameter nodes by the position of their name in the sort list, compared
        ''' case-insensitively. Names not in the list share position Count + 1, so they follow all
        ''' listed names and are ordered among themselves by case-insensitive text comparison.
        ''' Example: with the list Width, Height, the nodes Depth, height, Alpha, Width sort as
        ''' Width, height, Alpha, Depth.
        ''' </summary>
        Private Class NameSortComparer
            Implements IComparer(Of NodeViewModel)

            Private _sortlist As New List(Of String)
            Public Sub New(sortlist As List(Of String))
                _sortlist = sortlist
            End Sub

            Public Function Compare(x As NodeViewModel, y As NodeViewModel) As Integer Implements IComparer(Of NodeViewModel).Compare
                Dim retval As Integer
                Dim searchvalue As String

                ' FirstOrDefault yields Nothing for an unlisted name, which IsNullOrEmpty treats
                ' as not found; IndexOf then gives the position of the listed spelling that
                ' matched.
                searchvalue = _sortlist.Where(Function(n) x.Parameter.Name.Equals(n, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                Dim index1 As Integer
                If Not String.IsNullOrEmpty(searchvalue) Then
                    index1 = _sortlist.IndexOf(searchvalue)
                Else
                    index1 = _sortlist.Count + 1
                End If

                Dim index2 As Integer
                searchvalue = _sortlist.Where(Function(n) y.Parameter.Name.Equals(n, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                If Not String.IsNullOrEmpty(searchvalue) Then
                    index2 = _sortlist.IndexOf(searchvalue)
                Else
                    index2 = _sortlist.Count + 1
                End If

                If index1 < index2 Then
                    retval = -1
                ElseIf index1 > index2 Then
                    retval = 1
                Else
                    ' Equal positions, chiefly among unlisted names, fall back to case-insensitive
                    ' text order.
                    retval = StrComp(x.Parameter.Name, y.Parameter.Name, CompareMethod.Text)
                End If

                Return retval
            End Function
        End Class

        ''' <summary>
        ''' Units for length and angle parameters, shown in tooltips; the defaults apply when the
        ''' article has no units element.
        ''' </summary>
        Private Class ClassUnits
            Public Sub New()
                Length = "mm"
                Angle = "Grad"
            End Sub
            Public Property Length As String
            Public Property Angle As String
        End Class

        ''' <summary>
        ''' Model for a text-entry parameter; Value holds the invariant-culture string, and
        ''' DisplayValue converts for the control through GetDisplayValue and SetValue.
        ''' </summary>
        Public Class TextBox
            Inherits ViewModel
            Implements IParameter

            Public Sub New()
                Name = String.Empty
                [Alias] = String.Empty
                Value = String.Empty
                ValueType = IParameter.ValueTypeEnum.String
                ToolTip = String.Empty
                MinValue = String.Empty
                MaxValue = String.Empty
            End Sub

            Public Property Name As String Implements IParameter.Name
            Public Property [Alias] As String Implements IParameter.Alias
            Public Property Value As String Implements IParameter.Value
            Public Property DisplayValue As String Implements IParameter.DisplayValue
                Get
                    Return GetDisplayValue(Me)
                End Get
                Set(value As String)
                    ' On rejection Value is unchanged, and the notification makes the bound
                    ' control read the old display value back.
                    If Not SetValue(Me, value) Then
                        OnPropertyChanged("DisplayValue")
                    End If
                End Set
            End Property

            Public Property ValueType As IParameter.ValueTypeEnum Implements IParameter.ValueType
            Public Property ToolTip As String Implements IParameter.ToolTip
            Public Property MinValue As String Implements IParameter.MinValue
            Public Property MaxValue As String Implements IParameter.MaxValue
        End Class

        ''' <summary>
        ''' Model for a boolean parameter; the state lives in Checked, and Value is its string form.
        ''' </summary>
        Public Class CheckBox
            Implements IParameter
            Public Sub New()
                Name = String.Empty
                [Alias] = String.Empty
                ValueType = IParameter.ValueTypeEnum.String
                MinValue = String.Empty
                MaxValue = String.Empty
                ToolTip = String.Empty
                TrueValue = "true"
                FalseValue = "false"
            End Sub

            Public Property Name As String Implements IParameter.Name
            Public Property [Alias] As String Implements IParameter.Alias
            Public Property Value As String Implements IParameter.Value
                Get
                    ' Reads back TrueValue or FalseValue, by default true and false, whatever text
                    ' was assigned before.
                    If Checked Then
                        Return TrueValue
                    Else
                        Return FalseValue
                    End If
                End Get
                Set(value As String)
                    ' Only an exact, case-sensitive match with TrueValue checks the box; any other
                    ' text, such as True or 1, unchecks it.
                    Checked = value.Equals(TrueValue)
                End Set
            End Property
            Public Property DisplayValue As String Implements IParameter.DisplayValue
                Get
                    Return Value
                End Get
                Set(value As String)
                    Me.Value = value
                End Set
            End Property

            Public Property ValueType As IParameter.ValueTypeEnum Implements IParameter.ValueType
            Public Property MinValue As String Implements IParameter.MinValue
            Public Property MaxValue As String Implements IParameter.MaxValue
            Public Property ToolTip As String Implements IParameter.ToolTip
            Public Property TrueValue As String
            Public Property FalseValue As String

            Private _checked As Boolean = False
            Public Property Checked As Boolean
                Get
                    Return _checked
                End Get
                Set(value As Boolean)
                    If _checked <> value Then
                        _checked = value
                    End If
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Model for a parameter chosen from Items; with Editable set the user may also type
        ''' values, which go through the same conversion and bounds check as TextBox.
        ''' </summary>
        Public Class ComboBox
            Inherits ViewModel
            Implements IParameter
            Public Sub New()
                Name = String.Empty
                [Alias] = String.Empty
                Value = String.Empty
                ValueType = IParameter.ValueTypeEnum.String
                MinValue = String.Empty
                MaxValue = String.Empty
                ToolTip = String.Empty
                Editable = False
                Items = New List(Of String)
            End Sub

            Public Property Name As String Implements IParameter.Name
            Public Property [Alias] As String Implements IParameter.Alias
            Public Property Value As String Implements IParameter.Value
            Public Property DisplayValue As String Implements IParameter.DisplayValue
                Get
                    Return GetDisplayValue(Me)
                End Get
                Set(value As String)
                    If Not SetValue(Me, value) Then
                        OnPropertyChanged("DisplayValue")
                    End If
                End Set
            End Property

            Public Property ValueType As IParameter.ValueTypeEnum Implements IParameter.ValueType
            Public Property MinValue As String Implements IParameter.MinValue
            Public Property MaxValue As String Implements IParameter.MaxValue
            Public Property ToolTip As String Implements IParameter.ToolTip
            Public Property Editable As Boolean
            Public Property Items As List(Of String)
        End Class

        ''' <summary>
        ''' Model for a small fixed list of string choices; DisplayValue passes the value through
        ''' unchanged.
        ''' </summary>
        Public Class RadioButtons
            Implements IParameter
            Public Sub New()
                Name = String.Empty
                [Alias] = String.Empty
                Value = String.Empty
                ValueType = IParameter.ValueTypeEnum.String
                MinValue = String.Empty
                MaxValue = String.Empty
                ToolTip = String.Empty
                Items = New List(Of String)
            End Sub

            Public Property Name As String Implements IParameter.Name
            Public Property [Alias] As String Implements IParameter.Alias
            Public Property Value As String Implements IParameter.Value
            Public Property DisplayValue As String Implements IParameter.DisplayValue
                Get
                    Return Value
                End Get
                Set(value As String)
                    Me.Value = value
                End Set
            End Property

            Public Property ValueType As IParameter.ValueTypeEnum Implements IParameter.ValueType
            Public Property MinValue As String Implements IParameter.MinValue
            Public Property MaxValue As String Implements IParameter.MaxValue
            Public Property ToolTip As String Implements IParameter.ToolTip
            Public Property Items As List(Of String)

            ''' <summary>
            ''' Converts between the shared string value and one button's checked state, with the
            ''' button's item string as the parameter.
            ''' </summary>
            Public Class RadioBoolToStringConverter
                Implements IValueConverter

                Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
                    ' With no value the binding leaves the button as it is.
                    If value Is Nothing Then
                        Return Binding.DoNothing
                    ElseIf String.IsNullOrEmpty(TryCast(parameter, String)) Then
                        Return New ArgumentNullException("parameter").ToString()
                    Else
                        ' Checked exactly when the value equals this button's string, compared
                        ' case-sensitively.
                        Return value.Equals(parameter.ToString())
                    End If
                End Function

                Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
                    ' Only a button becoming checked writes back; an unchecked button returns
                    ' DoNothing, so unchecking the previous choice cannot overwrite the new value.
                    If Not True.Equals(value) Then
                        Return Binding.DoNothing
                    End If
                    ' The button's own item string becomes the new DisplayValue.
                    Return parameter
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Group node model for an object element; only Name and Alias are filled, and
        ''' GetFlatList(False) and WriteValues leave it out.
        ''' </summary>
        Public Class Node
            Implements IParameter
            Public Sub New()
                Name = String.Empty
                [Alias] = String.Empty
                Value = String.Empty
                ValueType = IParameter.ValueTypeEnum.String
                MinValue = String.Empty
                MaxValue = String.Empty
                ToolTip = String.Empty
            End Sub

            Public Property Name As String Implements IParameter.Name
            Public Property [Alias] As String Implements IParameter.Alias
            Public Property Value As String Implements IParameter.Value
            Public Property DisplayValue As String Implements IParameter.DisplayValue
                Get
                    Return Value
                End Get
                Set(value As String)
                    Me.Value = value
                End Set
            End Property

            Public Property ValueType As IParameter.ValueTypeEnum Implements IParameter.ValueType
            Public Property MinValue As String Implements IParameter.MinValue
            Public Property MaxValue As String Implements IParameter.MaxValue
            Public Property ToolTip As String Implements IParameter.ToolTip
        End Class

        ''' <summary>
        ''' One article XML file. Name, File and Document are set together, and only when the file
        ''' exists, loads and has an article element under its first child node; otherwise all keep
        ''' their defaults, Document stays Nothing and ReadArticles drops the article.
        ''' </summary>
        Public Class Article
            Public Sub New(xmlFile As String, context As IRunContext)
                Dim doc As New Xml.XmlDocument

                If IO.File.Exists(xmlFile) Then
                    Try
                        doc.Load(xmlFile)
                        If doc.HasChildNodes Then
                            Dim article As Xml.XmlNode = doc.ChildNodes(0).SelectSingleNode("article")
                            If article IsNot Nothing Then
                                Dim element As Xml.XmlElement = TryCast(article, Xml.XmlElement)
                                If element IsNot Nothing Then
                                    _Name = element.GetAttribute("name")
                                    _File = xmlFile
                                    _Document = doc
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' Load and parse errors are logged at error level with the file path
                        ' instead of being raised.
                        context.Log(IRunContext.LogLevel.Err, String.Format("Fehler beim Laden der Artikel XML '{0}': {1}", xmlFile, ex.Message))
                    End Try
                End If
            End Sub

            Private _Name As String = String.Empty
            Public ReadOnly Property Name As String
                Get
                    Return _Name
                End Get
            End Property

            Private _File As String = String.Empty
            Public ReadOnly Property File As String
                Get
                    Return _File
                End Get
            End Property

            Private _Document As Xml.XmlDocument = Nothing
            Public ReadOnly Property Document As Xml.XmlDocument
                Get
                    Return _Document
                End Get
            End Property
        End Class

#End Region


    End Class

End Namespace
