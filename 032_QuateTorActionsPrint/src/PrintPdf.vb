' Prints a PDF according to a print configuration file, as one action that the host runs through
' its context. Both file parameters are required. Each is resolved through the context's variables
' and then path-completed, checked for existence and made absolute. The configuration is loaded
' into a PrintPreparations object, and the PDF is loaded into a PrintDocumentPdf. The resolved
' option values are copied onto the preparations, which then run against the document. Any failure
' in that stage closes a loaded document and is rethrown wrapped in an ApplicationException.
Imports QuateTor.Interfaces
Imports PrintPreparations = QuateTor.Print.PrintPreparations
Imports System.ComponentModel
Imports System.IO

<Action("{D1673664-58C2-48CD-B583-604DAE9C118B}", Name:="Print PDF", Title:="PrintPdf_Title", Description:="PrintPdf_Description", Category:="Print_Category", Position:=1)>
Public Class PrintPdf
  Implements IAction

#Region "Parameters"
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), DisplayName("PrintPdf_FilePdf_DisplayName"), Description("PrintPdf_FilePdf_Description"), PropertyOrder(1), File(FileAttribute.FileDialog.OpenFile, "PrintPdf_FilePdf_DialogTitle", "PrintPdf_FilePdf_DialogFilter"), Required>
  Public Property FilePdf As String = ""

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), DisplayName("PrintPdf_FilePrtCfg_DisplayName"), Description("PrintPdf_FilePrtCfg_Description"), PropertyOrder(2), File(FileAttribute.FileDialog.OpenFile, "PrintPdf_FilePrtCfg_DialogTitle", "PrintPdf_FilePrtCfg_DialogFilter"), Required>
  Public Property FilePrtCfg As String = ""

  ''' <summary>
  ''' Kept as text; Run resolves it and converts it with Val and then CShort.
  ''' </summary>
  <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Options), DisplayName("PrintPdf_Copies_DisplayName"), Description("PrintPdf_Copies_Description"), PropertyOrder(1), Variable(False)>
  Public Property Copies As String = "1"

  <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Options), DisplayName("PrintPdf_Page_DisplayName"), Description("PrintPdf_Page_Description"), PropertyOrder(2), Variable(False)>
  Public Property Page As String = ""

  <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Options), DisplayName("PrintPdf_User_DisplayName"), Description("PrintPdf_User_Description"), PropertyOrder(3), Variable(False), Required>
  Public Property User As String = ""

  <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Options), DisplayName("PrintPdf_OutputGroup_DisplayName"), Description("PrintPdf_OutputGroup_Description"), PropertyOrder(4), Variable(False)>
  Public Property OutputGroup As String = ""

  <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Options), DisplayName("PrintPdf_OutputControl_DisplayName"), Description("PrintPdf_OutputControl_Description"), PropertyOrder(5), Variable(False)>
  Public Property OutputControl As String = ""

#End Region

#Region "Run"

  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

#Region "Auswertung der Übergabeparameter."

    ' Only the raw text is checked here. A value that resolves to an empty path passes this check
    ' and then fails the File.Exists check below.
    If String.IsNullOrEmpty(FilePdf) Then
      Throw New ApplicationException(My.Resources.Language.PrintPdf_Msg_FilePdfMustBeSubmitted)
    End If

    ' Variables are resolved before path completion, so completion works on the final text rather
    ' than on a variable expression.
    Dim sFilePdf As String = context.Variable.Resolve(FilePdf)
    sFilePdf = context.PathCompletion(sFilePdf)

    If Not File.Exists(sFilePdf) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.PrintPdf_Msg_FilePdfNotExists, sFilePdf))
    End If

    ' This runs only after the existence check, so the logged and loaded path is absolute.
    sFilePdf = Path.GetFullPath(sFilePdf)

    If String.IsNullOrEmpty(FilePrtCfg) Then
      Throw New ApplicationException(My.Resources.Language.PrintPdf_Msg_FilePrtCfgMustBeSubmitted)
    End If

    Dim sFilePrtCfg As String = context.Variable.Resolve(FilePrtCfg)
    sFilePrtCfg = context.PathCompletion(sFilePrtCfg)

    If Not File.Exists(sFilePrtCfg) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.PrintPdf_Msg_FilePrtCfgNotExists, sFilePrtCfg))
    End If

    sFilePrtCfg = Path.GetFullPath(sFilePrtCfg)

#End Region

    Dim sPrintPreparations As New PrintPreparations    ' Der Printpreparations Objektkomplex.

    context.Log(IRunContext.LogLevel.Normal, $"Lade Druckkonfiguration '{sFilePrtCfg}'")

    ' Load reports failure by returning False, not by throwing, so the result is turned into an
    ' exception that names the file.
    If Not sPrintPreparations.Load(sFilePrtCfg) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.PrintPdf_Msg_ErrorLoadingFilePrtCfg, sFilePrtCfg))
    End If

    Dim sPrintDocumentPdf As PrintDocumentPdf = Nothing
    ' Tracks whether the document is open and still needs closing if an error occurs.
    Dim bLoaded As Boolean = False

    Try
      ' Objekt PrintDocument
      sPrintDocumentPdf = New PrintDocumentPdf With {
        .Context = context
      }

      ' PDF-Dokument laden ...
      sPrintDocumentPdf.Load(sFilePdf)
      ' Set only after Load succeeds, so a failed load is never closed in the handler.
      bLoaded = True

      context.Log(IRunContext.LogLevel.Normal, "Untersuche Dokument.")

      ' Parameter
      sPrintPreparations.User = context.Variable.Resolve(User)
      sPrintPreparations.OutputGroup = context.Variable.Resolve(OutputGroup)
      sPrintPreparations.OutputControl = context.Variable.Resolve(OutputControl)
      sPrintPreparations.Page = context.Variable.Resolve(Page)
      ' Val reads the leading number, so "2 copies" becomes 2 and "abc" becomes 0. A value above
      ' 32767 makes CShort throw, and that error is wrapped below.
      sPrintPreparations.Copies = CShort(Val(context.Variable.Resolve(Copies)))

      ' Run mit Objekt PrintDocument
      sPrintPreparations.Run(sPrintDocumentPdf)

      context.Log(IRunContext.LogLevel.Normal, $"Schließe Dokument '{sFilePdf}'.")
      ' Cleared before Close, so a Close that throws is not attempted a second time in the
      ' handler.
      bLoaded = False
      sPrintDocumentPdf.Close()

    Catch ex As Exception
      If bLoaded Then
        ' Errors from the cleanup Close are swallowed so that the original exception stays the
        ' inner exception.
        Try
          sPrintDocumentPdf.Close()
        Catch
        End Try
      End If
      ' Every failure in the loading and printing stage surfaces as this one message, with the
      ' cause attached as the inner exception.
      Throw New ApplicationException(My.Resources.Language.PrintPdf_Msg_ErrorRunPrint, ex)
    End Try
  End Sub

#End Region

End Class
