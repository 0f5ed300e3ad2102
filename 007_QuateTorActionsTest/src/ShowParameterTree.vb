' Shows a parameter list and a trigger value from workflow variables in a modal ParameterForm and,
' when Editable is set, writes the edited values back. Run reads both variables, packs them with
' the resolved title into a FormVariables object, and runs FormShow on an STA thread. FormShow
' updates that shared object only on OK, and Run reads it after Join, so the write-back sees the
' values the dialog thread left.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms
Imports QuateTor.Interfaces

<Action("{3205E8BA-9059-46BA-B809-742D47BF3F5C}",
        Name:="ShowParameterTree",
        Title:="ShowParameterTree_Title",
        Category:="TestAction_Catrgory",
        Description:="ShowParameterTree_Description",
        Position:=4)>
Public Class ShowParameterTree
    Implements IAction

    ''' <summary>
    ''' Shared between the two threads: Run fills it, FormShow may overwrite Parameter and Trigger,
    ''' and Run reads them back after Join.
    ''' </summary>
    Private Class FormVariables
        Public Property Title As String
        Public Property Trigger As String
        Public Property Parameter As List(Of Object)
        Public Property Editable As Boolean
    End Class

    <Category("Global_Category_Input")>
    <DisplayName("ShowParameterTree_Parameter_DisplayName")>
    <Description("ShowParameterTree_Parameter_Description")>
    <DefaultValue("ShowParameterTree_Parameter_DefaultValue")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property Parameter As String

    <Category("Global_Category_Input")>
    <DisplayName("ShowParameterTree_Trigger_DisplayName")>
    <Description("ShowParameterTree_Trigger_Description")>
    <DefaultValue("ShowParameterTree_Trigger_DefaultValue")>
    <PropertyOrder(2)>
    <Required>
    <Variable(True)>
    Public Property Trigger As String

    <Category("Global_Category_Input")>
    <DisplayName("ShowParameterTree_Title_DisplayName")>
    <Description("ShowParameterTree_Title_Description")>
    <PropertyOrder(3)>
    Public Property Title As String

    <Category("Global_Category_Input")>
    <DisplayName("ShowParameterTree_Editable_DisplayName")>
    <Description("ShowParameterTree_Editable_Description")>
    <PropertyOrder(4)>
    Public Property Editable As Boolean

    Public Sub New()
        Parameter = My.Resources.Language.ShowParameterTree_Parameter_DefaultValue
        Trigger = My.Resources.Language.ShowParameterTree_Trigger_DefaultValue
        Title = My.Resources.Language.ShowParameterTree_Title
        Editable = False
    End Sub

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(Me.Parameter) Then
            Throw New ApplicationException("Keine Variable für die Parameter hinterlegt.")
        End If

        Dim parameterList As List(Of Object) = Nothing
        Try
            ' The value must fit List(Of Object); a failure while reading it into parameterList
            ' becomes the missing-parameter-list error, with no inner exception.
            parameterList = context.Variable.Get(Me.Parameter)
        Catch ex As Exception
            Throw New ApplicationException(String.Format("Keine Parameterliste in Variable '{0}' vorhanden", Me.Parameter))
        End Try

        Dim formThread As New Thread(AddressOf FormShow)
        formThread.SetApartmentState(ApartmentState.STA)

        ' Trigger is read with Variable.Get rather than Resolve, and outside the Try, so a failure
        ' there propagates unchanged.
        Dim var As New FormVariables With {
            .Title = context.Variable.Resolve(Me.Title),
            .Parameter = parameterList,
            .Trigger = context.Variable.Get(Me.Trigger),
            .Editable = Editable
        }

        ' Start the thread with the FormVariables
        formThread.Start(var)
        ' Wait for Join
        formThread.Join()

        ' Falls editierbar, Werte zurückschreiben
        If Editable Then
            ' If the dialog was cancelled, var still holds the values read before it opened, so
            ' those same values are written back.
            context.Variable.Set(Me.Parameter, var.Parameter)
            context.Variable.Set(Me.Trigger, var.Trigger)
        End If

    End Sub

    Private Sub FormShow(vars As FormVariables)

        Try
            ' Formular anzeigen
            Using frm As ParameterForm = New ParameterForm(vars.Title, vars.Editable, vars.Trigger, vars.Parameter)
                ' Tests Me.Editable, the same property Run copied into vars.Editable, so the
                ' form's edit mode and the copy-back agree.
                If frm.ShowDialog() = DialogResult.OK AndAlso Me.Editable Then
                    ' ggf. aktueller Wert
                    vars.Parameter = frm.Parameter
                    vars.Trigger = frm.Trigger
                End If
            End Using
        Catch ex As Exception
        End Try

    End Sub

End Class
