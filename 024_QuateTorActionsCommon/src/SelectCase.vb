' Opens a select-case block. It resolves the Wert expression through the context's variables and
' checks it against the type chosen in Art. It then encodes the result as "prefix|0|value" and
' stores it in RunInfo under this action's own id. The prefix is d for number, b for boolean and s
' for string; the inline comments name the middle 0 as the aggregation field. The value is written
' before options.SubJob.Run is called, so it is already in RunInfo while the sub-actions execute.
Imports System.ComponentModel
Imports QuateTor.Interfaces
<ActionAttribute("{8E604B47-F479-47EF-80BE-92BBE0EDA7D9}", Name:=NameOf(My.Resources.Language.SelectCase_Name), Title:=NameOf(My.Resources.Language.SelectCase_Titel), Description:=NameOf(My.Resources.Language.SelectCase_Description), Category:=NameOf(My.Resources.Language.Global_Category_Commands), Position:=4, AllowSubAction:=True)>
Public Class SelectCase
    Implements IAction

#Region "Properties"
    ''' <summary>
    '''  Welche Funktion soll ausgeführt werden?
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.IfThenElse_TypeOfValues_DsiplayName))>
    <Description(NameOf(My.Resources.Language.IfThenElse_TypeOfValues_Description))>
    <PropertyOrder(1)>
    Public Property Art As WertArt = WertArt.Zeichenkette

    ''' <summary>
    '''  Welche Funktion soll ausgeführt werden?
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.SelectCase_Value_DisplayName))>
    <Description(NameOf(My.Resources.Language.SelectCase_Value_Description))>
    <PropertyOrder(2)>
    <Variable()>
    <Required>
    Public Property Wert As String = ""

#End Region

#Region "Enumerations"
    Public Enum WertArt
        <Description(NameOf(My.Resources.Language.IfThenElse_Enum_ValueType_String))> Zeichenkette
        <Description(NameOf(My.Resources.Language.IfThenElse_Enum_ValueType_Number))> Zahl
        <Description(NameOf(My.Resources.Language.IfThenElse_Enum_ValueType_Boolean))> [Boolean]
    End Enum
#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Holds the encoded start value that ends up in RunInfo under options.Id.
        Dim name As String = String.Empty

        Dim wertRun As String = String.Empty

        Select Case Art
            Case WertArt.Zahl
                Try
                    wertRun = context.Variable.Resolve(Wert)
                    ' Assigning the string to a Double makes VB convert it and throw for
                    ' non-numeric text. The converted number is discarded and the resolved text is
                    ' kept, so "12" is stored as "d|0|12". Failures from Resolve itself are also
                    ' reported with the cast-to-number message.
                    Dim tmp As Double = wertRun
                    wertRun = $"d|0|{wertRun}" ' Name|0=Value , d=Double , 0=Aggregation
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToANumber, ""))
                End Try
                Exit Select
            Case WertArt.Boolean
                Try
                    Dim resolvedValue As String = context.Variable.Resolve(Wert)
                    Dim value As String

                    ' German and English words are matched case-insensitively first, so "Ja"
                    ' becomes "b|0|True". Any other text goes to CBool, which turns "1" into True
                    ' and "0" into False and throws for text such as "maybe". That exception
                    ' surfaces as the cast-to-boolean message.
                    Select Case resolvedValue.ToLower()
                        Case "false", "falsch", "nein", "no"
                            value = "False"

                        Case "true", "wahr", "ja", "yes"
                            value = "True"

                        Case Else
                            ' Both branches store the normalised "True" or "False", never the raw
                            ' text, so all boolean cases share one spelling.
                            If CBool(resolvedValue) Then
                                value = "True"
                            Else
                                value = "False"
                            End If
                    End Select
                    wertRun = $"b|0|{value}" ' Name|0=Value , b=Boolean , 0=Aggregation
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToABoolean, ""))
                End Try
                Exit Select
            Case WertArt.Zeichenkette
                Try
                    ' Text values are not converted, so an exception in this branch can only come
                    ' from Resolve.
                    wertRun = context.Variable.Resolve(Wert)
                    wertRun = $"s|0|{wertRun}" ' Name|0=Value , s=String , 0=Aggregation
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.IfThenElse_Msg_VariableCouldntBeCastToAString, ""))
                End Try
                Exit Select
        End Select

        Try
            ' Startwert an IfThenEnd -> Case übergeben
            name = wertRun

        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.electCase_Msg_FailedHandingOver, ""))
        End Try

        ' Start Wert an Select Case übergeben
        context.RunInfo(options.Id) = name

        ' Unteraktion ausführen
        options.SubJob.Run()

    End Sub

End Class
