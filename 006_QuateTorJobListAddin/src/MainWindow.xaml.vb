' Shows the add options for the Add file command, with the grid bound to the AddOptions instance.
' One checkbox is built for each offered extension and pre-ticked when its upper-cased name is
' already in SelectedExtensions. On OK, SelectedExtensions is replaced with the ticked labels in
' upper case and the window closes with DialogResult True, which ShowAddWindow returns.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls

Public Class MainWindow

    Private ReadOnly _info As AddOptions

    Public Sub New(info As AddOptions)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _info = info
        ContainerGrid.DataContext = _info
        For Each info_Extension In _info.ExtensionsToShow
            Dim ext_chb As New CheckBox With {.Content = info_Extension}
            Extensions.Children.Add(ext_chb)
            If info.SelectedExtensions.Contains(info_Extension.ToUpper()) Then
                ext_chb.IsChecked = True
            End If
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As RoutedEventArgs) Handles cmdOK.Click
        Dim selectedExtensions As New List(Of String)
        For Each xChild In Extensions.Children()
            Dim c As Control = CType(xChild, Control)
            ' Only CheckBox children count, so any other control in the Extensions panel is
            ' ignored.
            If (c.GetType() = GetType(CheckBox)) Then
                Dim chk As CheckBox = CType(c, CheckBox)
                If chk.IsChecked Then
                    selectedExtensions.Add(CStr(chk.Content).ToUpper())
                End If
            End If
        Next
        ' Replaces the list with the checkbox labels, upper-cased.
        _info.SelectedExtensions = selectedExtensions

        DialogResult = True
        Close()
    End Sub


    Public ReadOnly Property Version As String
        Get
            Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        End Get
    End Property
End Class
