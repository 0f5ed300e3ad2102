' Lets a workflow user pick one or more folders and writes the choice to workflow variables. Run
' resolves the start folder and title and packs them into a ShowValues object. It shows the dialog
' on a separate single-threaded-apartment thread while the calling thread waits on Join. The
' dialog thread writes the outcome and the selected paths back into that same ShowValues instance,
' the only state the two threads share. After the join, Run copies the results into the variables
' named by SelectedFolder and SelectedFolders, or clears those variables when the dialog was not
' confirmed.
Imports QuateTor.Interfaces
Imports System.Threading
Imports System.ComponentModel
Imports SOLROTIA.FrameWork.Common.Dialogs

<Action("{BC42BE15-BAE5-44AD-A738-22D5AE33A1E1}", Name:="SelectFolder", Title:="SelectFolder_Title", Description:="SelectFolder_Description", Category:="CommonFileSystem_Category", Position:=13, AllowSubAction:=False)>
Public Class SelectFolder
    Implements IAction

    ''' <summary>
    ''' Carries inputs to the dialog thread and results back, since Thread.Start passes a single
    ''' object and the thread method returns nothing.
    ''' </summary>
    Private Class ShowValues

        Public Property InitialDirectory As String
        Public Property Title As String
        Public Property Multiselect As Boolean
        Public Property Result As Boolean?
        Public Property SelectedFolder() As String
        Public Property SelectedFolders() As String()

    End Class

    Private Sub ShowFolderBrowserDialog(ByVal values As ShowValues)

        values.Result = True

        Dim dlg As FolderBrowserDialog = New FolderBrowserDialog

        With dlg
            If Not (String.IsNullOrEmpty(values.InitialDirectory)) Then .SelectedPath = values.InitialDirectory
            .Description = values.Title
            .ShowNewFolderButton = True
            .UseDescriptionForTitle = True
            .Multiselect = values.Multiselect
        End With

        ' Result is nullable, so a dialog that returns no value leaves Result as Nothing, which
        ' the check here and the one in Run treat like a cancel.
        values.Result = dlg.ShowDialog()
        If values.Result = True Then
            values.SelectedFolder = dlg.SelectedPath
            values.SelectedFolders = dlg.SelectedPaths
        End If

    End Sub

    ''' <summary>
    ''' Title is not set here and stays Nothing until configured.
    ''' </summary>
    Public Sub New()
        Me.StartFolder = ""
        Me.SelectedFolder = ""
        Me.SelectedFolders = ""
    End Sub

    Private _StartFolder As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SelectFolder_StartFolder_DisplayName")>
    <Description("SelectFolder_StartFolder_Description")>
    <PropertyOrder(1)>
    Public Property StartFolder() As String
        Get
            Return Me._StartFolder
        End Get
        Set(ByVal value As String)
            Me._StartFolder = value
        End Set
    End Property

    Private _Title As String
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("SelectFolder_Title_DisplayName")>
    <Description("SelectFolder_Title_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property Title() As String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As String)
            Me._Title = value
        End Set
    End Property

    Private _Multiselect As Boolean
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("SelectFolder_Multiselect_DisplayName")>
    <Description("SelectFolder_Multiselect_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property Multiselect() As Boolean
        Get
            Return Me._Multiselect
        End Get
        Set(ByVal value As Boolean)
            Me._Multiselect = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a variable name, not a path; Run leaves that variable untouched when the name is
    ''' empty.
    ''' </summary>
    Private _SelectedFolder As String
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("SelectFolder_SelectedFolder_DisplayName")>
    <Description("SelectFolder_SelectedFolder_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property SelectedFolder() As String
        Get
            Return Me._SelectedFolder
        End Get
        Set(ByVal value As String)
            Me._SelectedFolder = value
        End Set
    End Property

    Private _SelectedFolders As String
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("SelectFolder_SelectedFolders_DisplayName")>
    <Description("SelectFolder_SelectedFolders_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property SelectedFolders() As String
        Get
            Return Me._SelectedFolders
        End Get
        Set(ByVal value As String)
            Me._SelectedFolders = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim values As New ShowValues With {
            .InitialDirectory = context.Variable.Resolve(Me.StartFolder),
            .Title = context.Variable.Resolve(Me.Title),
            .Multiselect = Me.Multiselect
        }

        ' Shell folder dialogs need an STA thread, which the calling thread may not be, so the
        ' dialog gets its own. Join blocks Run until the dialog closes, so values is read only
        ' after the thread has finished writing it.
        Dim dialogThread As New Thread(AddressOf ShowFolderBrowserDialog)
        dialogThread.SetApartmentState(ApartmentState.STA)
        dialogThread.Start(values)
        dialogThread.Join()

        If values.Result = True Then
            If Not String.IsNullOrEmpty(Me.SelectedFolder) Then
                ' With multiselect, the single-folder output becomes the parent of the first
                ' selected path: "C:\Data\A" combined with ".." and normalised by GetFullPath
                ' gives "C:\Data".
                If (Me.Multiselect) Then
                    context.Variable.Set(Me.SelectedFolder, IO.Path.GetFullPath(IO.Path.Combine(values.SelectedFolders.First(), "..")))
                Else
                    context.Variable.Set(Me.SelectedFolder, values.SelectedFolder)
                End If
            End If
            If Not String.IsNullOrEmpty(Me.SelectedFolders) Then
                ' The variable receives a List(Of String) although the property itself is a
                ' String, because the property only names the variable.
                context.Variable.Set(Me.SelectedFolders, values.SelectedFolders.ToList)
            End If
        Else
            ' On cancel each named variable is still written, with an empty string or an empty
            ' list, so later steps see an empty result rather than whatever the variable held
            ' before.
            If Not String.IsNullOrEmpty(Me.SelectedFolder) Then
                context.Variable.Set(Me.SelectedFolder, String.Empty)
            End If
            If Not String.IsNullOrEmpty(Me.SelectedFolders) Then
                context.Variable.Set(Me.SelectedFolders, New List(Of String)())
            End If
        End If

    End Sub

End Class
