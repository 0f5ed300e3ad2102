' Lists the items of an enumerable workflow variable in a modal grid dialog, one row per item. Run
' builds a one-column string table from the variable, then shows it through FormShow on an STA
' thread and waits for the dialog to close.
Imports System.ComponentModel
Imports System.Threading
Imports QuateTor.Interfaces

<Action("{944C525F-81AA-410D-8C93-249981D9BDFF}",
        Name:="ShowListOfInGrid",
        Title:="ShowListOfInGrid_Title",
        Category:="TestAction_Catrgory",
        Description:="ShowListOfInGrid_Description",
        Position:=1)>
Public Class ShowListOfTypeInGrid
    Implements IAction

#Region "Public"

#Region "Properties"

    <Category("Global_Category_Input")>
    <DisplayName("ShowListOfInGrid_List_DisplayName")>
    <Description("ShowListOfInGrid_List_Description")>
    <DefaultValue("ShowListOfInGrid_List_DefaultValue")>
    <Required>
    <Variable(True)>
    Public Property List As String

    <Category("Global_Category_Input")>
    <DisplayName("ShowListOfInGrid_Title_DisplayName")>
    <Description("ShowListOfInGrid_Title_Description")>
    Public Property Title As String

#End Region

    Public Sub New()
        List = My.Resources.Language.ShowListOfInGrid_List_DefaultValue
        Title = My.Resources.Language.ShowListOfInGrid_Title
    End Sub

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim dt As New DataTable

        ' Tests the backing field directly; a missing or empty name goes straight to the Else
        ' error without any lookup.
        If Not String.IsNullOrEmpty(_List) Then

            Dim rs As Object
            Try
                rs = context.Variable.Get(List)
                dt.Columns.Add("Inhalt", GetType(String))
                ' The item collection is late bound: a Nothing value, a non-enumerable value or a
                ' Nothing item throws inside the Try and surfaces as the missing-list error. For a
                ' list holding 3 and 7, the table gets the rows "3" and "7".
                For Each itm In rs
                    dt.Rows.Add(New Object() {itm.ToString()})
                Next
            Catch ex As Exception
                Throw New ApplicationException(String.Format("Keine Liste in Variable '{0}' vorhanden", List))
            End Try

        Else
            Throw New ApplicationException("Keine Variable für die Liste hinterlegt.")
        End If

        Dim formThread As New Thread(AddressOf FormShow)
        formThread.SetApartmentState(ApartmentState.STA)

        ' Start the thread
        formThread.Start(dt)

        formThread.Join()

    End Sub

    Private Sub FormShow(rs As DataTable)

        Try
            ' Title is passed as stored, without Variable.Resolve.
            Using frm As New FormDataTable(rs, Title)
                frm.ShowDialog()
            End Using
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
