' Computes a fingerprint string for the part open in a SolidWorks instance and stores it in a
' run-context variable. Run takes the SldWorks object from the variable named by SolidWorks and
' checks that an active document exists and is a part. It then hands the application and document
' to FingerprintCalculator while CommandInProgress is held True. The result is written to the
' variable named by Variable and logged.
Imports System.ComponentModel
Imports QuateTor.Interfaces


<[Interfaces].Action("{7E9990CE-05C9-4856-9E1A-76B93AA20CD4}", _
    Name:="Fingerprint", _
    Title:="Fingerprint_Title", _
    Description:="Für das aktive Dokument (nur Teile erlaubt) wird ein Fingerabdruck anhand verschiedenener Gegebenheiten erstellt. Diese sind: Anzahl verschiedener Öberflächen, Anzahl verschiedener Kurventypen, Oberfläche, Volumen, Anzahl Körper und Trägheitsmomente.", _
    Category:="Global_Catergory_SolidWorks", _
    UseTimeout:=True, _
    Position:=4 _
)> _
Public Class Fingerprint
    Implements [Interfaces].IAction


    ''' <summary>
    ''' Holds a variable name, not the application; Run uses this name as given, without resolving
    ''' it.
    ''' </summary>
    Private _solidWorks As String = "SOLIDWORKS"
    ''' <summary>
    ''' Gets or sets the variable which holds the SolidWorks.Interop.sldworks.SldWorks class.
    ''' </summary>
    ''' <value>The name of the variable.</value>
    <Category("Eingabe")> _
    <DisplayName("SOLIDWORKS")> _
    <Description("Geben sie hier an, in welcher Variable sich die SolidWorks Instanz befindet")> _
    <DefaultValue("SOLIDWORKS")> _
    <[Interfaces].Variable(AllowConstant:=True)> _
    <[Interfaces].Required()> _
    Public Property SolidWorks() As String
        Get
            Return _solidWorks
        End Get
        Set(ByVal value As String)
            _solidWorks = value
        End Set
    End Property

    Private _variable As String = "Fingerprint"
    <Category("Ausgabe")> _
    <DisplayName("Variable")> _
    <Description("Geben die dan Namen der Variable ein, in der der Fingerabdruck abgelegt werden soll.")> _
    <DefaultValue("Fingerprint")> _
    <[Interfaces].Variable(AllowConstant:=True)> _
    <[Interfaces].Required()> _
    Public Property Variable() As String
        Get
            Return _variable
        End Get
        Set(ByVal value As String)
            _variable = value
        End Set
    End Property

    ''' <summary>
    ''' Checks run in a fixed order: SolidWorks name, lookup and cast, a non-Nothing instance, the
    ''' output variable name, an active document, the document type. Each failure raises an
    ''' ApplicationException with its own message.
    ''' </summary>
    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run

        If (Me.SolidWorks Is Nothing) OrElse (Me.SolidWorks.Length = 0) Then
            Throw New ApplicationException("kein Variable angegeben, in der sich das offene SolidWorks befindet.")
        End If

        Dim app As Global.SolidWorks.Interop.sldworks.SldWorks
        Try
            app = CType(context.Variable.[Get](Me.SolidWorks), Global.SolidWorks.Interop.sldworks.SldWorks)
        Catch codeEx As Exception
            Throw New ApplicationException("kein SolidWorks in Variable '" & Me.SolidWorks & "' vorhanden")
        End Try

        If app Is Nothing Then
            Throw New ApplicationException("kein offenes SolidWorks in Variable '" & Me.SolidWorks & "'")
        End If

        If (Me.Variable Is Nothing) OrElse (Me.Variable.Length = 0) Then
            Throw New ApplicationException("Variablennamen wurde nicht angegeben")
        End If

        Dim doc As Global.SolidWorks.Interop.sldworks.ModelDoc2 = CType(app.ActiveDoc, Global.SolidWorks.Interop.sldworks.ModelDoc2)
        If doc Is Nothing Then
            Throw New ApplicationException("kein Dokument geladen.")
        End If

        ' Only document type 1 passes; for any other type the error message states the document is
        ' not a part.
        If doc.GetType() <> 1 Then
            Throw New ApplicationException("Dokument ist kein Bauteil")
        End If

        ' The previous CommandInProgress value is saved so that the Finally block restores it even
        ' when the calculation fails, leaving the instance as it was found.
        Dim prevInProgress As Boolean = app.CommandInProgress
        app.CommandInProgress = True
        Try
            Dim f As New SOLROTIA.FrameWork.SolidWorks.FingerprintCalculator(app, doc)
            Dim fp As String = f.Fingerprint
            ' The variable is set before logging, so if logging throws, the value is already
            ' stored even though the error is reported as a fingerprint failure.
            context.Variable.Set(Me.Variable, fp)

            context.Log(QuateTor.Interfaces.IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2}", My.Resources.Language.Fingerprint_Title, Me.Variable, fp))
        Catch ex As Exception
            ' Unlike the checks above, this error keeps the original exception as InnerException.
            Throw New ApplicationException("Fehler bei der Bestimmung des Fingerabdrucks.", ex)
        Finally
            app.CommandInProgress = prevInProgress
        End Try

    End Sub

End Class
