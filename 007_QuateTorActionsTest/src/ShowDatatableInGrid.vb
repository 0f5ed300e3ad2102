' Shows a DataTable held in a workflow variable in a modal grid dialog. Run checks that a variable
' name is configured, reads the table from the run context and resolves the title. It then hands
' both to FormShow on a new STA thread, because the Windows Forms dialog needs a single-threaded
' apartment. Run blocks on Join until the dialog closes, so the action finishes only after the
' user dismisses the grid.
Imports System.ComponentModel
Imports System.Threading
Imports QuateTor.Interfaces

<Action("{BCFF6353-D8B1-407D-9CE0-9CFDC7748A40}",
        Name:="ShowDatatableInGrid",
        Title:="ShowDatatableInGrid_Title",
        Category:="TestAction_Catrgory",
        Description:="ShowDatatableInGrid_Description",
        Position:=2)>
Public Class ShowDatatableInGrid
    Implements IAction

#Region "Private"

    ''' <summary>
    ''' Bundles the table and the resolved title, because Thread.Start passes a single object to
    ''' FormShow.
    ''' </summary>
    Private Class FormShowInfo
        Public Property Dt As System.Data.DataTable
        Public Property Title As String
    End Class

#End Region

    ''' <summary>
    ''' Holds the name of the variable that contains the table, not the table itself; Run rejects
    ''' Nothing or an empty string before any lookup.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("ShowDatatableInGrid_Datatable_DisplayName")>
    <Description("ShowDatatableInGrid_Datatable_Description")>
    <DefaultValue("ShowDatatableInGrid_Datatable_DefaultValue")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property Datatable As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("ShowDatatableInGrid_Datatable_Title")>
    <Description("ShowDatatableInGrid_Datatable_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property Title As String

    Public Sub New()
        Datatable = My.Resources.Language.ShowDatatableInGrid_Datatable_DefaultValue
        Title = My.Resources.Language.ShowDatatableInGrid_Title
    End Sub

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim dt As System.Data.DataTable = Nothing
        If Datatable Is Nothing OrElse Datatable.Length = 0 Then
            Throw New ApplicationException("Keine Variable für die Ergebnistebelle hinterlegt.")
        End If
        Try
            ' Any exception while reading the variable into dt is replaced by one naming the
            ' variable, with no inner exception.
            dt = context.Variable.Get(Me.Datatable)
        Catch ex As Exception
            Throw New ApplicationException(String.Format("Keine Ergebnistabelle in Variable '{0}' vorhanden", Me.Datatable))
        End Try

        Dim formThread As New Thread(AddressOf FormShow)
        ' Must be called before Start, since the apartment state cannot be changed once the thread
        ' is running.
        formThread.SetApartmentState(ApartmentState.STA)

        ' Start the thread with the FormShowInfo
        formThread.Start(New FormShowInfo With {
                                      .Dt = dt,
                                      .Title = context.Variable.Resolve(Title)
                                     })
        ' Wait for Join
        formThread.Join()

    End Sub

    Private Sub FormShow(fsi As FormShowInfo)

        Try
            Using frm As FormDataTable = New FormDataTable(fsi.Dt, fsi.Title)
                frm.ShowDialog()
            End Using
        Catch ex As Exception
        End Try

    End Sub

End Class
