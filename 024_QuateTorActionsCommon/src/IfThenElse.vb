' Evaluates one comparison between two configured values and records the outcome for the running
' job. Run resolves both operands through the run context's variables and converts them according
' to the chosen value kind (text, number or yes/no). It then applies the chosen operator and logs
' both operands with the result. The Boolean outcome is stored in the context's run info under the
' step's Id, and the nested sub-job is started after that. A failed conversion or comparison
' raises an exception, so no result is stored and the sub-job does not start.
Imports QuateTor.Interfaces

''' <summary>
''' Aktion: IF 
''' </summary>
<ActionAttribute("{D6E776B5-B162-47D4-8ECD-CAC609EB3DC0}", Name:="IF", Title:="IfThenElse_Title", Description:="IfThenElse_Description", Category:="Global_Category_Commands", Position:=3, AllowSubAction:=True)>
Public Class IfThenElse
    Implements IAction

#Region "Working-Variables"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Selects how both operands are converted before they are compared; the default, Zeichenkette,
    ''' compares the resolved values as Resolve returns them, with no conversion.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <System.ComponentModel.DisplayName("IfThenElse_TypeOfValues_DsiplayName")>
    <System.ComponentModel.Description("IfThenElse_TypeOfValues_Description")>
    <PropertyOrder(1)>
    Public Property Art As WertArt = IfThenElse.WertArt.Zeichenkette

    <CategoryOrder("Global_Category_Input", 1)>
    <System.ComponentModel.DisplayName("IfThenElse_Value1_DisplayName")>
    <System.ComponentModel.Description("IfThenElse_Value1_Description")>
    <PropertyOrder(2)>
    <List(True, True, "Attribute_True", "Attribute_False")>
    <Required>
    Public Property Wert1 As String = ""

    <CategoryOrder("Global_Category_Input", 1)>
    <System.ComponentModel.DisplayName("IfThenElse_ComparisonOperator_DisplayName")>
    <System.ComponentModel.Description("IfThenElse_ComparisonOperator_Description")>
    <System.ComponentModel.DefaultValue("=")>
    <PropertyOrder(3)>
    <List(False, False, "=", ">", ">=", "<", "<=", "<>", "Like")>
    Public Property Vergleichsoperator As String = "="

    <CategoryOrder("Global_Category_Input", 1)>
    <System.ComponentModel.DisplayName("IfThenElse_Value2_DisplayName")>
    <System.ComponentModel.Description("IfThenElse_Value2_Description")>
    <PropertyOrder(4)>
    <List(True, True, "Attribute_True", "Attribute_False")>
    Public Property Wert2 As String = ""

#End Region

#Region "Enums"

    Public Enum WertArt
        <System.ComponentModel.Description("IfThenElse_Enum_ValueType_String")>
        Zeichenkette
        <System.ComponentModel.Description("IfThenElse_Enum_ValueType_Number")>
        Zahl
        <System.ComponentModel.Description("IfThenElse_Enum_ValueType_Boolean")>
        [Boolean]
    End Enum

#End Region

    Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Stays False unless an operator case below assigns it.
        Dim test As Boolean = False

        ' Both operands are late-bound Object values, so the same operator code below compares
        ' doubles, Booleans or resolved text, depending on which branch filled them.
        Dim zahl1 = Nothing
        Dim zahl2 = Nothing

        Select Case Me.Art
            Case WertArt.Zahl
                Try
                    ' CDbl parses with the current culture, so text that does not match that
                    ' culture's number format fails here and raises the number error for operand
                    ' 1.
                    zahl1 = CDbl(context.Variable.Resolve(Wert1))
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToANumber, "1"))
                End Try

                Try
                    zahl2 = CDbl(context.Variable.Resolve(Wert2))
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToANumber, "2"))
                End Try
            Case WertArt.Boolean
                Try
                    Dim text1 As String = context.Variable.Resolve(Wert1)
                    ' If Resolve returns Nothing, ToLower throws, and the Catch turns that into
                    ' the Boolean error for operand 1. English and German yes/no words are matched
                    ' regardless of letter case, e.g. "JA" becomes True.
                    Select Case text1.ToLower
                        Case "false", "falsch", "nein", "no"
                            zahl1 = False
                        Case "true", "wahr", "ja", "yes"
                            zahl1 = True
                        Case Else
                            ' Any other text is left to CBool, and text it cannot convert raises
                            ' the Boolean error.
                            zahl1 = CBool(text1)
                    End Select
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToABoolean, "1"))
                End Try
                Try
                    ' Uses the same word mapping as operand 1, with errors naming operand 2.
                    Dim text2 As String = context.Variable.Resolve(Wert2)
                    Select Case text2.ToLower
                        Case "false", "falsch", "nein", "no"
                            zahl2 = False
                        Case "true", "wahr", "ja", "yes"
                            zahl2 = True
                        Case Else
                            zahl2 = CBool(text2)
                    End Select
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToABoolean, "2"))
                End Try

            Case Else
                ' Text mode compares the resolved values directly, character by character. With
                ' ">", "10" against "9" gives False because '1' sorts before '9'. In Zahl mode,
                ' 10.0 > 9.0 gives True.
                zahl1 = context.Variable.Resolve(Wert1)
                zahl2 = context.Variable.Resolve(Wert2)
        End Select

        Try
            ' There is no Case Else, so an operator text not listed here leaves test False, and
            ' that False is still logged and stored.
            Select Case Me.Vergleichsoperator
                Case "="
                    test = (zahl1 = zahl2)
                Case "<>"
                    test = (zahl1 <> zahl2)
                Case ">"
                    ' For Boolean operands VB orders True below False, so with Art set to Boolean,
                    ' True < False yields True.
                    test = (zahl1 > zahl2)
                Case "<"
                    test = (zahl1 < zahl2)
                Case "<="
                    test = (zahl1 <= zahl2)
                Case ">="
                    test = (zahl1 >= zahl2)
                Case "Like"
                    ' This exception is passed on by the Try around the operators, so Like on numbers
                    ' or yes/no values stops the step before any result is stored.
                    If Art <> WertArt.Zeichenkette Then
                        'Note: Like geht nur mit Zeichenketten
                        Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_LikeOnlyWithString, "1"))
                    Else
                        Dim z1Str = ""
                        Dim z2Str = ""
                        ' Both sides are lower-cased so the pattern ignores letter case, e.g.
                        ' Wert1 "Report.TXT" with Wert2 "*.txt" gives True. An operand that is
                        ' Nothing counts as an empty string here.
                        If Not zahl1 Is Nothing Then z1Str = zahl1.ToString.ToLower
                        If Not zahl2 Is Nothing Then z2Str = zahl2.ToString.ToLower
                        test = (z1Str Like z2Str)
                    End If
            End Select

            ' An operand that resolved to Nothing is shown in the log as the literal word Nothing.
            Dim z1 As String = "Nothing"
            Dim z2 As String = "Nothing"
            If Not zahl1 Is Nothing Then
                z1 = zahl1.ToString
            End If
            If Not zahl2 Is Nothing Then z2 = zahl2.ToString

            ' The log is written only after a successful comparison and lists operand 1, the
            ' operator, operand 2 and the Boolean result.
            context.Log(IRunContext.LogLevel.Information, String.Format("{0}: {1} {2} {3} := {4}", My.Resources.Language.IfThenElse_Title, z1, Me.Vergleichsoperator, z2, test.ToString()))

        Catch ex As Exception
            'Vergleichsoperator kann nicht verglichen werden
            Throw
        End Try

        ' The result is stored under this step's Id only when the comparison succeeded, and the
        ' sub-steps below run whether it is True or False.
        context.RunInfo(options.Id) = test

        '-- Subaktion ausfüren
        options.SubJob.Run()

    End Sub

End Class
