Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Common.Tests.JobRun

''' <summary>
''' Each test builds a job from Step and Act elements and runs it synchronously through JobRun. It
''' then checks the job's variables, its log text or the message of the error the job ended with.
''' </summary>
Public Class FlowJobsTests

    <Fact>
    Public Sub FolderRunsItsSteps()
        ' Folder is given no properties, and its only child is a SetVariable. Finding %A% set
        ' shows the child ran, and a Nothing error shows the job ended without failing.
        Dim run As New JobRun([Step]("QuateTor.Actions.Common", "Folder", {}, Act("SetVariable", "Name", "%A%", "Value", "im Ordner")))
        Assert.Null(run.Error)
        Assert.Equal("im Ordner", run.Var("%A%"))
    End Sub

    ''' <summary>IF compares as numbers and only the Statement branch that matches its result runs.</summary>
    <Fact>
    Public Sub IfThenElseRunsMatchingStatement()
        ' Each call builds and runs a separate job, so every input starts with fresh variables.
        ' Step turns the integer 1 for Art into the invariant text "1".
        Dim job = Function(n As String) New JobRun(
            Act("SetVariable", "Name", "%N%", "Value", n),
            [Step]("QuateTor.Actions.Common", "IfThenElse", {"Art", 1, "Wert1", "%N%", "Vergleichsoperator", ">", "Wert2", "10"},
                   [Step]("QuateTor.Actions.Common", "Statement", {"Wert", "Wahr"}, Act("SetVariable", "Name", "%R%", "Value", "groß")),
                   [Step]("QuateTor.Actions.Common", "Statement", {"Wert", "Falsch"}, Act("SetVariable", "Name", "%R%", "Value", "klein"))))
        ' %N% resolves to 12, and 12 > 10 is true, so only the "Wahr" Statement runs and sets %R%.
        Dim run = job("12")
        Assert.Null(run.Error)
        Assert.Equal("groß", run.Var("%R%"))
        ' The log shows the resolved value of %N% rather than its name, followed by the operator,
        ' the right value and the boolean result after ":=".
        Assert.Contains("12 > 10 := True", run.Log)
        ' 9 < 10 as numbers, where the texts would compare the other way
        Assert.Equal("klein", job("9").Var("%R%"))
        ' A text that is not a number ends the whole job with an error instead of taking the false
        ' branch.
        Assert.Equal("Wert 1 ist keine Zahl.", job("zwölf").Error)
        ' Here IfThenElse has no child Statements and still fails. This shows that Like is
        ' rejected for Art 1 whatever branches follow.
        Assert.Equal("Like geht nur mit Zeichenketten (1).", New JobRun(Act("IfThenElse", "Art", 1, "Wert1", "12", "Vergleichsoperator", "Like", "Wert2", "12")).Error)
    End Sub

    ''' <summary>SelectCase hands its value to its Case branches, which compare it as a number by their operator.</summary>
    <Fact>
    Public Sub SelectCaseRunsMatchingCase()
        ' Both cases compare against the same caseValue with "<" and ">=". For two numbers exactly
        ' one of them holds, so exactly one sets %R%.
        Dim job = Function(n As String, caseValue As String) New JobRun(
            Act("SetVariable", "Name", "%N%", "Value", n),
            [Step]("QuateTor.Actions.Common", "SelectCase", {"Art", 1, "Wert", "%N%"},
                   [Step]("QuateTor.Actions.Common", "SelectCaseStatement", {"Vergleichsoperator", "<", "Wert", caseValue}, Act("SetVariable", "Name", "%R%", "Value", "klein")),
                   [Step]("QuateTor.Actions.Common", "SelectCaseStatement", {"Vergleichsoperator", ">=", "Wert", caseValue}, Act("SetVariable", "Name", "%R%", "Value", "groß"))))
        ' 9 < 10 holds, so %R% becomes "klein".
        Dim run = job("9", "10")
        Assert.Null(run.Error)
        Assert.Equal("klein", run.Var("%R%"))
        ' The ">=" case is also evaluated and logged, with the SelectCase value on the left and
        ' the case value on the right.
        Assert.Contains("Fall: 9 >= 10 := False", run.Log)
        Assert.Equal("groß", job("12", "10").Var("%R%"))
        ' A case value that is not a number ends the job with an error that quotes the case value
        ' as written.
        Assert.Equal("Der Wert 'zehn' konnte nicht mit dem Wert von Select Case verglichen werden.", job("9", "zehn").Error)
    End Sub

    ''' <summary>The loop counts from Start, Count times; SetVariable appends each counter to a list.</summary>
    <Fact>
    Public Sub ForLoopFillsList()
        ' With Start 2 and Count 3, the counter takes three values: 2, 3, 4. Count is a number of
        ' passes, not an end value. PositionVariable -1 appends each value to %L%.
        Dim run As New JobRun([Step]("QuateTor.Actions.Common", "ForLoop", {"Start", "2", "Count", "3", "Variable", "%i%"},
                                     Act("SetVariable", "Name", "%L%", "PositionVariable", "-1", "Value", "%i%")))
        Assert.Null(run.Error)
        ' %L% holds a list of objects, so it is cast before joining.
        Assert.Equal("2,3,4", String.Join(",", DirectCast(run.Var("%L%"), IEnumerable(Of Object))))
        ' Count must be a whole number. Text fails, and the error quotes the value.
        Assert.Equal("Die Anzahl 'drei' ist keine ganze Zahl.", New JobRun(Act("ForLoop", "Start", "1", "Count", "drei")).Error)
    End Sub

    ''' <summary>ForEachList walks a list with a counter until ExitStatement leaves the loop; the job goes on after it.</summary>
    <Fact>
    Public Sub ForEachListLeftByExitStatement()
        ' Three appends build %L% as a, b, c. In each pass %last% is set first. Then a text
        ' comparison (Art 0) with "b" decides whether ExitStatement type 10 runs.
        Dim run As New JobRun(
            Act("SetVariable", "Name", "%L%", "PositionVariable", "-1", "Value", "a"),
            Act("SetVariable", "Name", "%L%", "PositionVariable", "-1", "Value", "b"),
            Act("SetVariable", "Name", "%L%", "PositionVariable", "-1", "Value", "c"),
            [Step]("QuateTor.Actions.Common", "ForEachList", {"Liste", "%L%", "Variable", "%item%", "StepVariable", "%c%"},
                   Act("SetVariable", "Name", "%last%", "Value", "%item%"),
                   [Step]("QuateTor.Actions.Common", "IfThenElse", {"Art", 0, "Wert1", "%item%", "Vergleichsoperator", "=", "Wert2", "b"},
                          [Step]("QuateTor.Actions.Common", "Statement", {"Wert", "Wahr"}, Act("ExitStatement", "ExitType", 10)))),
            Act("SetVariable", "Name", "%after%", "Value", "weiter"))
        Assert.Null(run.Error)
        ' %last% is "b", so the pass for "c" never started.
        Assert.Equal("b", run.Var("%last%"))
        ' "b" is the second element, so the counter stands at "2" when the loop is left. The
        ' assertion shows the counter is stored as text.
        Assert.Equal("2", run.Var("%c%"))
        ' ExitType 10 leaves only the loop, so the step after the loop still runs. Compare type 20
        ' in ExitStatementEndsJob.
        Assert.Equal("weiter", run.Var("%after%"))
        ' A list variable that was never set is an error, and the message quotes the name as
        ' written.
        Assert.Equal("Die Liste '%none%' ist nicht gefüllt.", New JobRun(Act("ForEachList", "Liste", "%none%", "Variable", "%item%")).Error)
    End Sub

    <Fact>
    Public Sub ExitStatementEndsJob()
        ' ExitType 20 stops the entire job. The step before it ran and the step after it did not.
        Dim run As New JobRun(Act("SetVariable", "Name", "%A%", "Value", "1"), Act("ExitStatement", "ExitType", 20), Act("SetVariable", "Name", "%B%", "Value", "2"))
        ' Ending the job this way is not a failure, so no error is reported.
        Assert.Null(run.Error)
        Assert.Equal("1", run.Var("%A%"))
        Assert.Null(run.Var("%B%"))
    End Sub

    ''' <summary>Position reads one element of a list (counting from 1), position 0 its count.</summary>
    <Fact>
    Public Sub SetVariableReadsListElement()
        Dim fill = {Act("SetVariable", "Name", "%L%", "PositionVariable", "-1", "Value", "x"), Act("SetVariable", "Name", "%L%", "PositionVariable", "-1", "Value", "y")}
        ' Position 2 reads the second element, "y", since positions count from 1. Position 0
        ' stores the element count.
        Dim run As New JobRun(fill.Concat({Act("SetVariable", "Name", "%E%", "Value", "%L%", "Position", "2"), Act("SetVariable", "Name", "%N%", "Value", "%L%", "Position", "0")}).ToArray())
        Assert.Equal("y", run.Var("%E%"))
        ' The count is stored as the integer 2, not the text "2".
        Assert.Equal(2, run.Var("%N%"))
        ' With two elements, position 3 is out of range and ends the job with an error.
        Assert.Equal("Die Position 3 ist größer als die Anzahl der Elemente (2).", New JobRun(fill.Concat({Act("SetVariable", "Name", "%E%", "Value", "%L%", "Position", "3")}).ToArray()).Error)
        ' A SetVariable without a Name property fails.
        Assert.Equal("Es wurde kein Variablenname angegeben.", New JobRun(Act("SetVariable", "Value", "x")).Error)
    End Sub

    <Fact>
    Public Sub SleepWaits()
        ' The stopwatch also covers loading the job, so only a lower bound on the elapsed time can
        ' be checked.
        Dim watch = Stopwatch.StartNew()
        Assert.Null(New JobRun(Act("Sleep", "Milliseconds", 300)).Error)
        Assert.True(watch.ElapsedMilliseconds >= 300)
    End Sub

    <Fact>
    Public Sub GenerateGuidSetsVariable()
        Dim run As New JobRun(Act("GenerateGUID", "Variable", "%G%"))
        ' TryParse with Nothing as its output discards the parsed value, so only the format of the
        ' variable is checked.
        Assert.True(Guid.TryParse(CStr(run.Var("%G%")), Nothing))
    End Sub

    <Fact>
    Public Sub EnvironmentVariableReadsValue()
        ' The variable is set for the whole test process and is not removed afterwards.
        Environment.SetEnvironmentVariable("QT_TEST_VALUE", "aus der Umgebung")
        Assert.Equal("aus der Umgebung", New JobRun(Act("EnvironmentVariable", "EnvironmentVariable", "QT_TEST_VALUE", "Variable", "%E%")).Var("%E%"))
        ' A name that is not set is reported with the name quoted exactly as given, percent signs
        ' included.
        Assert.Equal("Die Umgebungsvariable '%QT_NOT_SET%' ist ungültig oder nicht vorhanden.", New JobRun(Act("EnvironmentVariable", "EnvironmentVariable", "%QT_NOT_SET%", "Variable", "%E%")).Error)
    End Sub

    ''' <summary>A VB script gets the run context, a C# script the variables; a script that does not compile fails.</summary>
    <Fact>
    Public Sub RunScriptCompilesAndCalls()
        ' a.vb uses the default class ScriptClass and method Run with a context. b.cs needs
        ' ClassName and ClassSub, which are given in the step. c.vb assigns text to an Integer in
        ' a Run without parameters.
        Dim dir As String = TempDir()
        File.WriteAllText(Path.Combine(dir, "a.vb"), "Public Class ScriptClass" & vbLf &
                          "  Public Sub Run(context As IRunContext, options As IRunOptions)" & vbLf &
                          "    context.Variable.Set(""%VB%"", context.Variable.Resolve(""vb %A%""))" & vbLf & "  End Sub" & vbLf & "End Class")
        File.WriteAllText(Path.Combine(dir, "b.cs"), "namespace S { public class C { public void Go(QuateTor.Interfaces.IVariable v) { v.Set(""%CS%"", 6 * 7); } } }")
        File.WriteAllText(Path.Combine(dir, "c.vb"), "Public Class ScriptClass : Public Sub Run() : Dim x As Integer = ""a"" : End Sub : End Class")
        ' The steps run in order, so %A% already holds "ok" when a.vb resolves "vb %A%".
        Dim run As New JobRun(Act("SetVariable", "Name", "%A%", "Value", "ok"),
                              Act("RunScriptRoslyn", "FilePath", Path.Combine(dir, "a.vb")),
                              Act("RunScriptRoslyn", "FilePath", Path.Combine(dir, "b.cs"), "ClassName", "S.C", "ClassSub", "Go"))
        Assert.Null(run.Error)
        Assert.Equal("vb ok", run.Var("%VB%"))
        ' 6 * 7 is stored as the integer 42, not as text.
        Assert.Equal(42, run.Var("%CS%"))
        Assert.Equal("Fehler im Skript.", New JobRun(Act("RunScriptRoslyn", "FilePath", Path.Combine(dir, "c.vb"))).Error)
        ' The default class is still used, but the requested method is absent, so the job fails
        ' with the method's name in the message.
        Assert.Equal("Die Methode 'Missing' existiert nicht.", New JobRun(Act("RunScriptRoslyn", "FilePath", Path.Combine(dir, "a.vb"), "ClassSub", "Missing")).Error)
        ' a script edited only in non-ASCII text runs as edited
        Dim script = Function(text As String) "Public Class ScriptClass" & vbLf & "  Public Sub Run(context As IRunContext, options As IRunOptions)" & vbLf &
                                              "    context.Variable.Set(""%U%"", """ & text & """)" & vbLf & "  End Sub" & vbLf & "End Class"
        ' Both versions of d.vb have the same path and the same ASCII text. Getting "ö" back the
        ' second time can only come from the newly written character.
        File.WriteAllText(Path.Combine(dir, "d.vb"), script("ä"))
        Assert.Equal("ä", New JobRun(Act("RunScriptRoslyn", "FilePath", Path.Combine(dir, "d.vb"))).Var("%U%"))
        File.WriteAllText(Path.Combine(dir, "d.vb"), script("ö"))
        Assert.Equal("ö", New JobRun(Act("RunScriptRoslyn", "FilePath", Path.Combine(dir, "d.vb"))).Var("%U%"))
    End Sub

    <Fact>
    Public Sub ThrowErrorEndsJobWithMessage()
        ' The message is resolved like other values, so %A% becomes 42. Throwing it stops the job
        ' before %B% is set.
        Dim run As New JobRun(Act("SetVariable", "Name", "%A%", "Value", "42"), Act("ThrowError", "Message", "Abbruch bei %A%"), Act("SetVariable", "Name", "%B%", "Value", "x"))
        Assert.Equal("Abbruch bei 42", run.Error)
        Assert.Null(run.Var("%B%"))
    End Sub

End Class
