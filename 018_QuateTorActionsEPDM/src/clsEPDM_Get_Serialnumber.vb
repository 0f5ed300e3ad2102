' Draws a number from a named serial number generator of the vault and stores it in a workflow
' variable. Run looks up the vault object through the variable named by EPDM and creates the
' serial number utility. It checks that the resolved generator name is among the vault's generator
' names, then writes the generated number to the variable named by Serialnumber. Failures are
' rewrapped as ApplicationException with the original message.
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces
Imports QuateTor.Actions

<Action("{D04DB55A-172F-41EB-8510-5F3326CC4D40}",
        Name:="EPDM_GetSerialNumber",
        Title:="TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_TITLE",
        Description:="TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_Get_Serialnumber
    Implements IAction

    ''' <summary>
    ''' Variable name under which the vault object is stored. Run only checks it for Nothing or
    ''' empty before the lookup.
    ''' </summary>
    Private _EPDM As String = "PDMP"
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property EPDM As String
        Get
            Return _EPDM
        End Get
        Set(ByVal value As String)
            _EPDM = value
        End Set
    End Property

    Private _Serialnumbergenerator As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_NAME_TITLE")>
    <Description("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property Serialnumbergenerator As String
        Get
            Return _Serialnumbergenerator
        End Get
        Set(ByVal value As String)
            _Serialnumbergenerator = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the name of the output variable, not the number itself; Run passes it to Variable.Set.
    ''' </summary>
    Private _Serialnumber As String = String.Empty
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERIALNUMBER_TITLE")>
    <Description("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERIALNUMBER_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property Serialnumber As String
        Get
            Return _Serialnumber
        End Get
        Set(ByVal value As String)
            _Serialnumber = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim arrGenerators() As String = Nothing
        Try
            If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            Dim vault As EdmVault5 = CType(context.Variable.Get(Me.EPDM), EdmVault5)
            Dim SNG As IEdmSerNoGen7 = vault.CreateUtility(EdmUtility.EdmUtil_SerNoGen)

            ' This call fills arrGenerators, which the next check needs, so an unknown generator
            ' name is rejected with its own message.
            SNG.GetSerialNumberNames(arrGenerators)

            Dim GeneratorName As String = context.Variable.Resolve(Me.Serialnumbergenerator)
            ' Contains compares whole strings exactly, so a name that differs only in case or
            ' surrounding spaces is rejected.
            If Not (arrGenerators.Contains(GeneratorName)) Then Throw New ApplicationException(My.Resources.Language.TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERNO_NOT_EXISTING)
            ' The result is stored exactly as the generator returns it, with no further
            ' formatting.
            Dim ResultNumber As String = SNG.GenerateSerNo(GeneratorName, 0, "0", 0, 0, 0, 0)
            context.Variable.Set(Me.Serialnumber, ResultNumber)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
