Imports SOLROTIA.FrameWork.MVVM
Imports System.Windows.Controls
Imports System.Windows
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports System.Data

Namespace Controls
    Public Class DataGridColumnUtil
        Inherits DependencyObject

        ' The following code is a dependency property called "Name".
        ' The reason for this is there should be a way to add additional "traits" 
        ' (in this case a "Name" property) to the column that aren't
        ' natively defined on the DataGridTemplateColumn class
        Public Shared ReadOnly NameProperty As DependencyProperty = _
        DependencyProperty.Register("Name", _
        GetType(String), GetType(DataGridColumnUtil), _
        New PropertyMetadata(""))

        ''' <summary>
        ''' Returns an empty string when no name has been set.
        ''' </summary>
        Public Shared Function GetName(obj As DependencyObject) As [String]

            Return CStr(obj.GetValue(NameProperty))

        End Function

        Public Shared Sub SetName(obj As DependencyObject, value As [String])

            obj.SetValue(NameProperty, value)

        End Sub

    End Class

    Public Class DataGridImageColumn
        Inherits DataGridTemplateColumn

        ' We need to override the column to generate a more complex element, a
        ' ContentPresenter.  Subclassing column to do this is preferred to templates
        ' because it creates less verbose output
        Protected Overrides Function GenerateElement(cell As DataGridCell, dataItem As Object) As FrameworkElement

            ' Here we are accessing the underlying data that we are binding to
            ' This is either a DataRowView from a DataTable or the actual object
            ' data from the ItemsSource if it is a collection of objects
            Dim drv As DataRowView = TryCast(dataItem, DataRowView)
            ' For DataTable sources, the Name must match a column of the row, because the DataRow
            ' indexer is used with it.
            If drv IsNot Nothing Then
                dataItem = drv.Row(DataGridColumnUtil.GetName(Me))
            End If

            ' Create a content presenter and bind it
            Dim cp As ContentPresenter = DirectCast(MyBase.GenerateElement(cell, dataItem), ContentPresenter)
            ' A binding without a source uses the inherited DataContext, the row item, so the
            ' content follows later changes to the field named by Name.
            BindingOperations.SetBinding(cp, ContentPresenter.ContentProperty, New Binding(DataGridColumnUtil.GetName(Me)))
            Return cp

        End Function

    End Class


    Public Class Filter

        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The collection is created with the instance, so it is never Nothing unless a caller
        ''' assigns Nothing. Assigning raises PropertyChanged even when the same instance is set
        ''' again.
        ''' </summary>
        Public Property FilterValues As ObservableCollection(Of FilterValue)

            Get
                Return _filterValues
            End Get
            Set(ByVal value As ObservableCollection(Of FilterValue))

                _filterValues = value
                OnPropertyChanged("FilterValues")
            End Set
        End Property

        Private _filterValues As New ObservableCollection(Of FilterValue)


        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class


End Namespace
