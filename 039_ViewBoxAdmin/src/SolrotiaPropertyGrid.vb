Imports System.ComponentModel

Public Class SolrotiaPropertyGrid : Inherits SolrotiaPropertyGridTab

    Private _selectedObject As Object
    Private _propertyGridSelectedObjectChanged

    Public Sub New()
        _propertyGridSelectedObjectChanged = False

    End Sub

    ''' <summary>
    ''' Shadows is not an override, so code holding a plain PropertyGrid reference sets the base
    ''' property and skips the wrapping.
    ''' </summary>
    Public Shadows Property SelectedObject() As Object
        Get
            Return _selectedObject
        End Get
        Set(ByVal value As Object)
            ' The handler is detached from the previous object so it no longer triggers refreshes.
            ' A new delegate for the same method and target matches the one that was added.
            If TypeOf _selectedObject Is INotifyPropertyChanged Then
                RemoveHandler CType(_selectedObject, INotifyPropertyChanged).PropertyChanged, New PropertyChangedEventHandler(AddressOf OnNotifyPropertyChanged)
            End If
            _selectedObject = value
            ' Nothing clears the base grid and skips the wrapping and the subscription.
            If value Is Nothing Then
                MyBase.SelectedObject = Nothing
                Exit Property
            End If

            Dim mCustomClass As New CustomPropertyGrid.CustomClass
            mCustomClass.Fill(value, Nothing)

            Me.Site = mCustomClass.GetSite()
            MyBase.SelectedObject = mCustomClass

            If TypeOf value Is INotifyPropertyChanged Then
                AddHandler CType(value, INotifyPropertyChanged).PropertyChanged, New PropertyChangedEventHandler(AddressOf OnNotifyPropertyChanged)
            End If

        End Set
    End Property

    Private Sub OnNotifyPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Redraws the grid so values shown through the wrapper reflect the changed object.
        Refresh()
    End Sub

    Private Sub PropertyGrid_SelectedGridItemChanged(ByVal sender As Object,
       ByVal e As SelectedGridItemChangedEventArgs) Handles Me.SelectedGridItemChanged

        ' The flag is cleared first, so the required-field search runs only once per new
        ' selection.
        If _propertyGridSelectedObjectChanged = True Then
            ' Set the ObjectSelectionChanged event's indicator to false.
            _propertyGridSelectedObjectChanged = False

            ' Get the root GridItem from the selected GridItem.
            Dim mRootGridItem As GridItem = GetRootGridItem()
            If Not mRootGridItem Is Nothing Then
                SearchRequiredGridItem(mRootGridItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that returns True as soon as it selects an item, which stops the
    ''' traversal. Expandable items are only descended into and are never tested themselves. A value
    ''' counts as empty when it is Nothing or its text is zero length.
    ''' </summary>
    Private Function SearchRequiredGridItem(ByVal gridItem As GridItem) As Boolean
        If gridItem.Expandable Then
            For Each mChildGridItem As GridItem In gridItem.GridItems
                If SearchRequiredGridItem(mChildGridItem) Then Return True
            Next
        ElseIf Not gridItem.PropertyDescriptor.Attributes(GetType(RequiredAttribute)) Is Nothing Then

            If gridItem.Value Is Nothing OrElse gridItem.Value.ToString().Length = 0 Then
                gridItem.Select()
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub PropertyGrid_SelectedObjectsChanged(ByVal sender As Object,
       ByVal e As EventArgs) Handles Me.SelectedObjectsChanged
        ' Under Alphabetical or NoSort the flag stays False, so no required item is auto-selected.
        If Not _selectedObject Is Nothing Then
            Select Case Me.PropertySort
                Case PropertySort.Categorized, PropertySort.CategorizedAlphabetical
                    ' Set the ObjectSelectionChanged event's indicator to true.
                    _propertyGridSelectedObjectChanged = True

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Climbs Parent links from the selected item to the root. Returns Nothing when no item is
    ''' selected.
    ''' </summary>
    Private Function GetRootGridItem() As GridItem
        Dim mRootGridItem As GridItem = Me.SelectedGridItem

        If Not mRootGridItem Is Nothing Then
            Do While Not (mRootGridItem.GridItemType = GridItemType.Root)
                mRootGridItem = mRootGridItem.Parent
            Loop
        End If

        Return mRootGridItem
    End Function

    Public Shadows Event PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)

    ''' <summary>
    ''' Re-raises the base event with this grid as sender, for handlers of the shadowing event.
    ''' </summary>
    Private Sub PropertyGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles MyBase.PropertyValueChanged
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub

End Class
