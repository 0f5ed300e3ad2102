' Shows an object through a wrapper while keeping the object itself as SelectedObject. It also
' focuses the first empty required property after a new object is shown. The setter places a
' filled CustomPropertyGrid.CustomClass in the base grid and refreshes on the object's
' PropertyChanged. SelectedObjectsChanged arms a flag, and the next SelectedGridItemChanged uses
' it for one search of the tree. ConvertToPropType turns a value into a property's type,
' unwrapping Nullable types.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices

Module ConvertProp
    ''' <summary>
    ''' A Nothing type yields Nothing. A Nothing value throws unless the type is Nullable, while
    ''' DBNull gives Nothing even for a non-nullable type. Example: "5" with Integer? unwraps to
    ''' Integer, and ChangeType returns 5.
    ''' </summary>
    Public Function ConvertToPropType(ByVal value As Object, ByVal type As Type) As Object
        Dim retValue As Object = Nothing

        If type IsNot Nothing Then
            Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable As Boolean = (underlyingType IsNot Nothing)
            If underlyingType Is Nothing Then underlyingType = type

            If value Is Nothing AndAlso Not isNullable Then Throw New Exception("Cant attrib null on non nullable. ")

            retValue = If(value Is Nothing OrElse Convert.IsDBNull(value), _
                          Nothing, _
                          Convert.ChangeType(value, underlyingType))

        End If

        Return retValue
    End Function

End Module


Public Class SolrotiaPropertyGrid : Inherits PropertyGrid


    Dim _selectedObject As Object
    Dim _propertyGridSelectedObjectChanged As Boolean

    Shadows Event PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
    Public Sub New()

        _propertyGridSelectedObjectChanged = False
    End Sub



    ''' <summary>
    ''' The getter returns the object as given, not the wrapper the base grid holds.
    ''' </summary>
    Overloads Property SelectedObject() As Object
        Get
            Return Me._selectedObject
        End Get
        Set(ByVal value As Object)
            ' Unhooks the previous object first, so an object no longer shown cannot keep
            ' refreshing this grid.
            Dim oldNotify As INotifyPropertyChanged = TryCast(Me._selectedObject, INotifyPropertyChanged)
            If oldNotify IsNot Nothing Then RemoveHandler oldNotify.PropertyChanged, AddressOf OnNotifyPropertyChanged
            Me._selectedObject = value

            If value Is Nothing Then
                MyBase.SelectedObject = Nothing


            Else
                Dim cc = New CustomPropertyGrid.CustomClass

                cc.Fill(value, Nothing)
                ' The wrapper supplies the grid's Site.
                Site = cc.GetSite()

                MyBase.SelectedObject = cc
                Dim notifyingValue As System.ComponentModel.INotifyPropertyChanged
                notifyingValue = TryCast(value, INotifyPropertyChanged)
                If notifyingValue IsNot Nothing Then AddHandler notifyingValue.PropertyChanged, AddressOf OnNotifyPropertyChanged

            End If
        End Set
    End Property

    Private Sub OnNotifyPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' The flag is cleared before searching because gridItem.Select raises this event again, and
    ''' the search must run only once per new object.
    ''' </summary>
    Private Sub PropertyGrid_SelectedGridItemChanged(ByVal sender As Object, ByVal e As SelectedGridItemChangedEventArgs) Handles Me.SelectedGridItemChanged
        If _propertyGridSelectedObjectChanged Then
            _propertyGridSelectedObjectChanged = False
            Dim gridItem As GridItem = GetRootGridItem()
            If gridItem IsNot Nothing Then
                SearchRequiredGridItem(gridItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search: expandable items are only descended into. A leaf marked Required whose
    ''' value is Nothing or an empty string is selected, and True stops the whole walk at that first
    ''' match.
    ''' </summary>
    Private Function SearchRequiredGridItem(gridItem As System.Windows.Forms.GridItem) As Boolean
        If gridItem.Expandable Then
            For Each subGridItem As GridItem In gridItem.GridItems
                If SearchRequiredGridItem(subGridItem) Then Return True
            Next
        Else
            If gridItem.PropertyDescriptor.Attributes.Item(GetType(RequiredAttribute)) IsNot Nothing Then
                If gridItem.Value Is Nothing OrElse gridItem.Value.ToString.Length = 0 Then
                    gridItem.Select()
                    Return True
                End If
            End If
        End If

        Return False
    End Function


    Private Sub PropertyGrid_SelectedObjectsChanged(ByVal sender As Object, e As EventArgs) Handles Me.SelectedObjectsChanged
        ' The search is armed only in categorized sorts and when an object is shown.
        If Not _selectedObject Is Nothing Then
            Select Case Me.PropertySort
                Case PropertySort.Categorized, PropertySort.CategorizedAlphabetical
                    _propertyGridSelectedObjectChanged = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Climbs Parent links from the current selection to the Root item, or returns Nothing when
    ''' nothing is selected.
    ''' </summary>
    Private Function GetRootGridItem() As GridItem
        Dim currentGridItem As GridItem = SelectedGridItem
        If currentGridItem IsNot Nothing Then
            While currentGridItem.GridItemType <> GridItemType.Root
                currentGridItem = currentGridItem.Parent
            End While
        End If

        Return currentGridItem

    End Function

    ''' <summary>
    ''' Re-raises the base event through the shadowing event, with this grid as sender.
    ''' </summary>
    Private Sub PropertyGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles MyBase.PropertyValueChanged
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub

End Class
