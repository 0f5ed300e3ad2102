' Assigns a value to a named job variable, optionally reading one element from a list variable or
' writing the value into a list. Run first decides where the value comes from. A single %name%
' reference together with Position picks one element, or the element count at position 0. Such a
' reference without Position passes the stored object through unchanged, and anything else is
' resolved through the context. When PositionVariable is set, the value is then placed into a list
' held under Name, which is created, appended to or padded as needed. StringCount only checks that
' Value holds exactly two percent signs.
Imports QuateTor.Interfaces

''' <summary>
''' SetVariable-Job:  Variable setzen
''' </summary>
<ActionAttribute("{E2154B8B-2549-4265-983C-70169E206BEF}", Name:="SetVariable", Title:="SetVariable_Title", Description:="SetVariable_Description", Category:="Global_Category_Commands", Position:=2)>
Public Class SetVariable
    Implements IAction

    ''' <summary>
    ''' Variable setzen
    ''' </summary>
    <CategoryOrder("SetVariable_Category_Variable", 1)>
    <System.ComponentModel.DisplayName("SetVariable_Name_DisplayName")>
    <System.ComponentModel.Description("SetVariable_Name_Description")>
    <Variable(True)>
    <PropertyOrder(0)>
    <Required>
    Public Property Name As String = String.Empty

    ''' <summary>
    ''' Variable setzen
    ''' </summary>
    <CategoryOrder("SetVariable_Category_Variable", 1)>
    <System.ComponentModel.DisplayName("SetVariable_PositionVariable_DisplayName")>
    <System.ComponentModel.Description("SetVariable_PositionVariable_Description")>
    <Variable(False)>
    <PropertyOrder(1)>
    Public Property PositionVariable As String = String.Empty

    ''' <summary>
    ''' Wert setzen
    ''' </summary>
    <CategoryOrder("SetVariable_Category_Value", 2)>
    <System.ComponentModel.DisplayName("SetVariable_Value_DisplayName")>
    <System.ComponentModel.Description("SetVariable_Value_Description")>
    <Variable(False)>
    <PropertyOrder(0)>
    Public Property Value As String = String.Empty

    ''' <summary>
    ''' Wert setzen
    ''' </summary>
    <CategoryOrder("SetVariable_Category_Value", 2)>
    <System.ComponentModel.DisplayName("SetVariable_PositionValue_DisplayName")>
    <System.ComponentModel.Description("SetVariable_PositionValue_Description")>
    <Variable(False)>
    <PropertyOrder(1)>
    Public Property Position As String = String.Empty

    ''' <summary>
    ''' Aktion ausführen
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Name is required; when it is empty or missing, all other work is skipped and the error
        ' at the end of this If is raised.
        If Not Me.Name Is Nothing AndAlso Me.Name.Length > 0 Then
            Dim obj = Nothing
            Dim logName As String = Name
            Dim valueText As String = ""
            ' Both position settings are resolved before use, and an empty result switches off the
            ' matching feature.
            Dim pos = context.Variable.Resolve(Me.Position)
            Dim posVar = context.Variable.Resolve(Me.PositionVariable)

            '-- Prüfen, ob die Variable eine Position ist 
            If Not String.IsNullOrEmpty(pos) AndAlso Not Me.Value Is Nothing AndAlso Me.Value.StartsWith("%") AndAlso Me.Value.EndsWith("%") AndAlso Me.StringCount(Me.Value, "%"c, False) = 2 Then
                'eine Position hat angegeben, also Element holen
                Dim listPosition As Integer
                Dim list = Nothing
                Dim listCount As Integer
                Try
                    ' Non-numeric text raises the integer error, which quotes the resolved
                    ' position.
                    listPosition = CInt(pos)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.SetVariable_Msg_PositionMustBeInteger, pos))
                End Try

                ' Position 0 is allowed and means "count"; only negative positions are rejected.
                If listPosition < 0 Then Throw New ApplicationException(My.Resources.Language.SetVariable_Msg_PositionMustBeGreaterThenZero)

                ' Get receives the whole %name% text, and its result is then treated as an array
                ' or a collection.
                list = context.Variable.Get(Me.Value)

                If list Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.ForEachList_Msg_ListNotFilled, Me.Value))

                '-- Anzahl der Elemente
                listCount = 0
                Try
                    If list.GetType.IsArray Then
                        ' Arrays report Length and other collections report Count, both
                        ' late-bound, so a value without either, such as a plain string, ends in
                        ' the Catch.
                        listCount = list.Length
                    Else
                        listCount = list.Count
                    End If
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.ForEachList_Msg_ListDoesntIncludeList, Me.Value))
                End Try

                '-- Variable setzen
                If listPosition = 0 Then
                    '-- Anzahl der Elemente ermitteln
                    obj = listCount
                    ' Example: for a list of three items, Position "0" sets the variable to 3.
                    valueText = listCount.ToString
                Else
                    ' Positions are 1-based: with three items, 1 to 3 are valid and 4 raises the
                    ' out-of-range error.
                    If listPosition > listCount Then Throw New ApplicationException(String.Format(My.Resources.Language.SetVariable_Msg_PositionMustBeSmallerThenNumberOfElements, pos, listCount.ToString))

                    '-- Element holen
                    If list.GetType.IsArray Then
                        ' The 1-based position becomes a 0-based index, so Position "2" reads the
                        ' second element.
                        obj = list(listPosition - 1)
                    Else
                        obj = list.Item(listPosition - 1)
                    End If

                    ' An element that is Nothing is logged as {NULL}, while Nothing itself is what
                    ' gets stored.
                    valueText = If(obj Is Nothing, "{NULL}", obj.ToString)

                    logName = Me.Name & "(" & pos.ToString & ")"
                End If
            ElseIf Not Me.Value Is Nothing AndAlso Me.Value.StartsWith("%") AndAlso Me.Value.EndsWith("%") AndAlso Me.StringCount(Me.Value, "%"c, False) = 2 Then
                ' Without a position, the referenced object is assigned as it is, so lists and
                ' other non-text values are not turned into text.
                obj = context.Variable.Get(Me.Value)
                Try
                    If obj IsNot Nothing Then
                        valueText = obj.ToString
                        ' The log text adds the runtime type name; if ToString fails, the log text
                        ' just stays empty.
                        valueText = valueText & " (" & TypeName(obj) & ")"
                    End If
                Catch ex As Exception
                    'keine Angabe zum Typ
                End Try

            Else
                ' Anything else, including text with more than two percent signs, goes through
                ' Resolve, and that result is what gets stored.
                obj = context.Variable.Resolve(Me.Value)
                valueText = CStr(obj)
            End If

            '-- Variable einer Liste übergeben
            If Not String.IsNullOrEmpty(posVar) Then
                Dim listPosition As Integer
                Dim list = Nothing
                Dim listCount As Integer
                Try
                    listPosition = CInt(posVar)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.SetVariable_Msg_PositionMustBeInteger, posVar))
                End Try

                ' In this mode -1 is also valid and means append, while 0 starts an empty list.
                If listPosition < -1 Then Throw New ApplicationException(My.Resources.Language.SetVariable_Msg_PositionMustBeGreaterThenZero)

                ' The current value under Name is the list that gets extended.
                list = context.Variable.Get(Me.Name)

                'Ist eine Liste vorhanden, die erweitert werden kann?
                listCount = 0
                Try
                    ' When nothing is stored yet, or the position is 0, a new empty List(Of
                    ' Object) is used, so position 0 replaces whatever Name held with an empty
                    ' list.
                    If list Is Nothing OrElse posVar = 0 Then
                        list = New List(Of Object)
                    ElseIf list.GetType.IsArray Then
                        listCount = list.Length
                    Else
                        listCount = list.Count
                    End If
                Catch ex As Exception
                    ' A value that is neither an array nor has a Count, e.g. a plain string, is
                    ' dropped and replaced by a new list.
                    list = New List(Of Object)
                End Try

                ' In append mode the element goes after the last one and the log shows the new
                ' length, e.g. a list of 2 logs Name(3).
                If posVar = -1 Then
                    If list.GetType.IsArray Then
                        'Liste wird umgewandelt
                        Dim oldLength As Integer = list.Length
                        ' Array.Resize puts a longer copy into the variable, so Name ends up
                        ' holding a new array.
                        System.Array.Resize(list, oldLength + 1)
                        list(oldLength) = obj
                        logName = String.Format("{0}({1})", Me.Name, list.Length)
                    Else
                        'Liste hat bereits die Anforderungen
                        list.Add(obj)
                        logName = String.Format("{0}({1})", Me.Name, list.Count)
                    End If
                Else
                    '-- Variable an dieser Stelle einfügen
                    If listPosition > listCount Then
                        ' A position past the end first grows the collection to exactly that
                        ' length.
                        If list.GetType.IsArray Then
                            'Hier wurden die Elemente übersprungen, jetzt die Sprünge auffüllen
                            System.Array.Resize(list, listPosition)
                        Else
                            ' Example: a list of 2 written at position 5 gets three Nothing
                            ' entries, reaching 5 items, before index 4 receives the value;
                            ' positions 3 and 4 stay Nothing.
                            For index As Integer = (listCount + 1) To listPosition
                                'Hier wurden die Elemente übersprungen, jetzt die Sprünge auffüllen
                                'List wird ist extra langsam
                                list.Add(Nothing)
                            Next
                        End If
                    End If

                    ' An entry at a position within range is overwritten, not shifted.
                    If listPosition > 0 Then list(listPosition - 1) = obj

                    ' The log shows the requested position, not the new length.
                    logName = String.Format("{0}({1})", Me.Name, posVar)
                End If

                '-- Liste in RunInfo schreiben
                obj = list

            End If

            '-- Variable in RunInfo schreiben
            context.Variable.Set(Me.Name, obj)

            ' valueText still describes the single value, so in list mode the log shows the
            ' element written rather than the whole list.
            context.Log(IRunContext.LogLevel.Information, String.Format("{0}: {1} = {2}", My.Resources.Language.SetVariable_Title, logName, valueText))

        Else
            Throw New ApplicationException(My.Resources.Language.SetVariable_Msg_NameOfVariableWasNotSubmitted)
        End If

    End Sub

    ''' <summary>
    ''' Finding the number of characters in a string
    ''' </summary>
    ''' <param name="text">The string to be scanned</param>
    ''' <param name="c">The char to search and count in the string</param>
    ''' <returns>Number of times the character appears</returns>
    Private Function StringCount(text As String, c As Char, casesensitive As Boolean) As Integer

        ' Lower-casing both the text and the character makes the match ignore letter case; for '%'
        ' this changes nothing.
        If Not casesensitive Then
            text = text.ToLower
            c = c.ToString.ToLower.First
        End If

        ' Counts matching characters with LINQ, e.g. "%a%" gives 2 and "%a%b%" gives 3, which
        ' fails the two-sign check in Run.
        Return (From ch As Char In text Where ch = c Select ch).Count

    End Function

End Class
