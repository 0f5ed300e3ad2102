' Runs a workflow action that asks the user for text and stores it in a variable. Run resolves
' Title, Text and Preset through the context's variables, shows the input window on a new STA
' thread, and waits for the window to close. The entered text is written back only when the window
' reports Ok and Input names a variable.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.Windows


<ActionAttribute("{842DD4C4-890D-4A54-9337-EF9C17B4A684}", Name:="InputBoxAct", Title:="InputBoxAct_Title", Description:="InputBoxAct_Description", Category:="Global_Category_Message", Position:=4)>
Public Class InputBoxAct
    Implements IAction
    Dim _Title As String = "QuateTor"
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> <DisplayName("InputBoxAct_Title_DisplayName")> <Description("InputBoxAct_Title_Description")> <PropertyOrder(1)> <Variable(False)>
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    Dim _Text As String = ""
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> <DisplayName("InputBoxAct_Text_DisplayName")> <Description("InputBoxAct_Text_Description")> <PropertyOrder(2)> <Variable(False)>
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property
    Dim _Multiline As Boolean = False
    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)> <DisplayName("InputBoxAct_Multiline_DisplayName")> <Description("InputBoxAct_Multiline_Description")> <PropertyOrder(1)>
    Public Property Multiline As Boolean
        Get
            Return _Multiline
        End Get
        Set(value As Boolean)
            _Multiline = value
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so it starts False.
    ''' </summary>
    Dim _Password As Boolean
    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)> <DisplayName("InputBoxAct_Password_DisplayName")> <Description("InputBoxAct_Password_Description")> <PropertyOrder(2)>
    Public Property Password As Boolean
        Get
            Return _Password
        End Get
        Set(value As Boolean)
            _Password = value
        End Set
    End Property
    Dim _Preset As String = ""
    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)> <DisplayName("InputBoxAct_Preset_DisplayName")> <Description("InputBoxAct_Preset_Description")> <PropertyOrder(3)>
    Public Property Preset As String
        Get
            Return _Preset
        End Get
        Set(value As String)
            _Preset = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the name of the variable that receives the entered text, not the text itself. An empty
    ''' name skips storing.
    ''' </summary>
    Dim _Input As String = ""
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Third)> <DisplayName("InputBoxAct_Input_DisplayName")> <Description("InputBoxAct_Input_Description")> <PropertyOrder(1)> <Required> <Variable(True)>
    Public Property Input As String
        Get
            Return _Input
        End Get
        Set(value As String)
            _Input = value
        End Set
    End Property

    Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Title, Text and Preset pass through Resolve before display, while Multiline and Password
        ' are copied as they are.
        Dim inputBoxData As New CustomInputBox With {
            .Title = context.Variable.Resolve(Me.Title),
            .Message = context.Variable.Resolve(Me.Text),
            .Multiline = Me.Multiline,
            .InputText = context.Variable.Resolve(Me.Preset),
            .Password = Me.Password
        }
        ' WPF windows need a single-threaded apartment, so the dialog gets its own STA thread
        ' whatever the calling thread's apartment is.
        Dim thread As New System.Threading.Thread(AddressOf OpenWin)
        thread.SetApartmentState(System.Threading.ApartmentState.STA)
        thread.Start(inputBoxData)
        ' Join blocks Run until OpenWin returns, which is when the modal dialog closes, so
        ' inputBoxData holds its final values when read below.
        thread.Join()

        ' Any result other than Ok leaves the variable unchanged.
        If inputBoxData.ButtonResult = MsgBoxAct.ResultEnum.Ok Then
            If Not String.IsNullOrEmpty(Me.Input) Then context.Variable.Set(Me.Input, inputBoxData.InputText)
        End If
    End Sub
    ''' <summary>
    ''' Runs on the STA thread. ShowDialog runs its own message loop and returns only when the
    ''' window closes.
    ''' </summary>
    Private Sub OpenWin(data As CustomInputBox)
        Dim win As New CustomInputBoxWindow With {
                        .DataContext = data
                    }
        win.ShowDialog()
    End Sub
End Class
