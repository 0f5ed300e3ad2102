' Models installer packages and their features as a tri-state checkbox tree, building each object
' from attributes of an XML element. A BundlePackage keeps its child elements in Childs, and each
' child's IsChecked setter calls back into its Package's UpdateCheckedState, which recomputes the
' package's state from all children and then notifies the PackageGroup. Setting a package's state
' pushes the value down to every child while _canUpdateChecked is cleared. Nothing stands for a
' mixed state.
Imports System.Xml.Linq
Imports QuateTor.Suite.Bootstrapper.UI.ViewModelBase
Imports Microsoft.Tools.WindowsInstallerXml.Bootstrapper
Imports System.Collections.ObjectModel

Namespace Model

#Region "Package"

    Public Class BundlePackage
        Inherits Package
        Implements IBundleElement

        ''' <summary>
        ''' Cleared only while the setter is pushing a value down to the children, so their
        ''' callbacks into UpdateCheckedState do nothing during that loop.
        ''' </summary>
        Private _canUpdateChecked As Boolean = True
        ''' <summary>
        ''' Backing value for IsChecked; Nothing means some children are checked and some are not.
        ''' </summary>
        Private _execute As Boolean? = False

        Private _AllFeatures As New ObservableCollection(Of IBundleElement)

        Public ReadOnly Property Childs As ObservableCollection(Of IBundleElement) Implements IBundleElement.Childs
            Get
                Return _AllFeatures
            End Get
        End Property

        Public ReadOnly Property DisplayName As String

        Public ReadOnly Property Description As String

        Public ReadOnly Property SizeOnHardDrive As Double

        Public Property State As PackageState

        Public Property PackageGroup As PackageGroup

        Public ReadOnly Property Version As Version Implements IBundleElement.Version

        Public Property OldVersion As Version

        Public ReadOnly Property UpgradeCode As String

        Public ReadOnly Property IsVital As Boolean

        Public Property IsChecked As Boolean? Implements IBundleElement.IsChecked
            Get
                ' With children, the state is derived from them and cached in _execute, e.g.
                ' children True and False give Nothing; without children the stored value is
                ' returned unchanged.
                If (Childs.Count > 0) Then
                    If (Childs.All(Function(x) x.IsChecked = True)) Then
                        Me._execute = True
                    ElseIf (Childs.All(Function(x) x.IsChecked = False)) Then
                        Me._execute = False
                    Else
                        Me._execute = Nothing
                    End If
                End If
                Return Me._execute
            End Get
            Set(value As Boolean?)
                ' Equals treats two Nothing values as equal, so only a real change notifies, which
                ' stops the parent and child setters from calling each other endlessly.
                If value.Equals(Me._execute) = False Then
                    ' A mixed value is not pushed down, so the children keep their own states.
                    If value.HasValue Then
                        Me._canUpdateChecked = False
                        For Each pak As IBundleElement In Me.Childs
                            pak.IsChecked = value
                        Next
                        Me._canUpdateChecked = True
                    End If
                    Me._execute = value
                    Me.OnPropertyChanged("IsChecked")

                    If (Not Me.PackageGroup Is Nothing) Then
                        Me.PackageGroup.UpdateCheckedState()
                    End If
                End If
            End Set
        End Property

        Sub New(ByVal xElement As XElement)
            MyBase.New()
            Id = xElement.Attribute("Package").Value()
            Me._DisplayName = xElement.Attribute("DisplayName").Value()
            Me._Description = xElement.Attribute("Description").Value()
            ' Any value other than "yes", in any letter case, counts as not vital.
            Me._IsVital = YesNoToBoolean(xElement.Attribute("Vital").Value())

            Dim size As Int64
            ' The installed size is divided by one million, so 2500000 becomes 2.5; a value that
            ' does not parse leaves the size at 0.
            If (Int64.TryParse(xElement.Attribute("InstalledSize").Value(), size)) Then
                Me._SizeOnHardDrive = (size / 1000000.0)
            End If

            Me._Version = New Version(xElement.Attribute("Version").Value())

            ' UpgradeCode is optional: any exception while reading it is ignored and the property
            ' stays Nothing.
            Try
                Me._UpgradeCode = xElement.Attribute("UpgradeCode").Value()
            Catch ex As Exception

            End Try

        End Sub

        Private Function YesNoToBoolean(ByVal str As String) As Boolean
            If (str.ToLower() = "yes") Then
                Return True
            Else
                Return False
            End If
        End Function

        Friend Sub UpdateCheckedState()
            ' Assigns through the IsChecked setter, so notification and the group update only
            ' happen when the derived state actually changes.
            If (Childs.Count > 0 And _canUpdateChecked) Then
                If (Childs.All(Function(x) x.IsChecked = True)) Then
                    Me.IsChecked = True
                ElseIf (Childs.All(Function(x) x.IsChecked = False)) Then
                    Me.IsChecked = False
                Else
                    Me.IsChecked = Nothing
                End If
            End If
        End Sub
    End Class

    Public Class PackageFeature
        Inherits ViewModelBase.ViewModel
        Implements IBundleElement

        Private _execute As Boolean? = False

        Private _Childs As New ObservableCollection(Of IBundleElement)
        ''' <summary>
        ''' Features carry no version of their own and report an empty Version.
        ''' </summary>
        Private _Version As New Version()

        Private ReadOnly Property Childs As ObservableCollection(Of IBundleElement) Implements IBundleElement.Childs
            Get
                Return _Childs
            End Get
        End Property

        Public Property Package As BundlePackage

        Public ReadOnly Property PackageId As String

        Public ReadOnly Property FeatureId As String

        Public ReadOnly Property Parent As String

        Private _Title As String

        Public ReadOnly Property DisplayName As String
            Get
                Return _Title
            End Get
        End Property

        Public ReadOnly Property Description As String

        Public ReadOnly Property Level As String

        Public Property State As FeatureState

        Private ReadOnly Property Version As Version Implements IBundleElement.Version
            Get
                Return _Version
            End Get
        End Property

        Public Property IsChecked As Boolean? Implements IBundleElement.IsChecked
            Get
                Return Me._execute
            End Get
            Set(value As Boolean?)
                If value.Equals(Me._execute) = False Then
                    ' Nothing is not stored for a feature, but PropertyChanged still fires and the
                    ' package is asked to recompute.
                    If value.HasValue Then
                        Me._execute = value
                    End If

                    Me.OnPropertyChanged("IsChecked")

                    If (Not Me.Package Is Nothing) Then
                        Me.Package.UpdateCheckedState()
                    End If
                End If
            End Set
        End Property

        Sub New(ByVal featureNode As XElement)
            MyBase.New()
            ' Each attribute read here must be present on the element; Title is stored privately
            ' and exposed through DisplayName.
            Me._PackageId = featureNode.Attribute("Package").Value()
            Me._FeatureId = featureNode.Attribute("Feature").Value()
            Me._Parent = featureNode.Attribute("Parent").Value()
            Me._Title = featureNode.Attribute("Title").Value()
            Me._Description = featureNode.Attribute("Description").Value()
            Me._Level = featureNode.Attribute("Level").Value()
        End Sub
    End Class
#End Region

End Namespace
