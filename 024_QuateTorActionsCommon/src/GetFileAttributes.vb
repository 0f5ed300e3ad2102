' Reads the attributes and timestamps of one file or folder and stores each requested result in a
' run variable. File holds a variable name that Run resolves through context.Variable to a path.
' Each output property holds the name of the variable to fill, and an empty name skips that
' output. Flags are stored as the localized true/false texts from GetTrueFalse, and times as
' strings in the current thread's culture.
Imports System.IO
Imports System.ComponentModel
Imports QuateTor.Interfaces

<ActionAttribute("{50C24B0D-E1F5-49F4-89CA-130E0DDF85CB}", Name:="GetFileAttributes",
                  Title:="GetFileAttributes_Title", Description:="GetFileAttributes_Description",
                  Category:="CommonFileSystem_Category", Position:=4, AllowSubAction:=False)>
Public Class GetFileAttributes
  Implements IAction

  ''' <summary>
  ''' Every property starts as an empty string, so outputs the user leaves unset fail Run's length
  ''' checks and are skipped rather than meeting Nothing.
  ''' </summary>
  Sub New()
    File = String.Empty
    [Readonly] = String.Empty
    Hidden = String.Empty
    [System] = String.Empty
    Archive = String.Empty
    Encrypted = String.Empty
    Directory = String.Empty
    CreationTime = String.Empty
    LastWriteTime = String.Empty
    LastAccessTime = String.Empty
  End Sub

  ''' <summary>
  ''' Holds a variable name, not a path; Run resolves it before touching the file system.
  ''' </summary>
  <System.ComponentModel.DisplayName("GetFileAttributes_File_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Input", 1),
   [Description]("GetFileAttributes_File_Description")>
  <PropertyOrderAttribute(1)>
  <Required>
  <Variable(False)>
  Public Property File As String

  ''' <summary>
  ''' Each output property holds the name of the variable to set, not a value, ordered 1 to 9 within
  ''' the output category.
  ''' </summary>
  <System.ComponentModel.DisplayName("FileAttributes_Readonly_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_Readonly_Description")>
  <PropertyOrderAttribute(1)>
  <Variable(True)>
  Public Property [Readonly] As String

  <System.ComponentModel.DisplayName("FileAttributes_Hidden_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_Hidden_Description")>
  <PropertyOrderAttribute(2)> <Variable(True)>
  Public Property Hidden As String

  <System.ComponentModel.DisplayName("FileAttributes_System_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_System_Description")>
  <PropertyOrderAttribute(3)> <Variable(True)>
  Public Property [System] As String

  <System.ComponentModel.DisplayName("FileAttributes_Archive_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_Archive_Description")>
  <PropertyOrderAttribute(4)> <Variable(True)>
  Public Property Archive As String

  <System.ComponentModel.DisplayName("FileAttributes_Encrypted_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_Encrypted_Description")>
  <PropertyOrderAttribute(5)> <Variable(True)>
  Public Property Encrypted As String

  <System.ComponentModel.DisplayName("FileAttributes_Directory_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_Directory_Description")>
  <PropertyOrderAttribute(6)> <Variable(True)>
  Public Property Directory As String

  <System.ComponentModel.DisplayName("FileAttributes_CreationTime_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_CreationTime_Description")>
  <PropertyOrderAttribute(7)> <Variable(True)>
  Public Property CreationTime As String

  <System.ComponentModel.DisplayName("FileAttributes_LastWriteTime_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_LastWriteTime_Description")>
  <PropertyOrderAttribute(8)> <Variable(True)>
  Public Property LastWriteTime As String

  <System.ComponentModel.DisplayName("FileAttributes_LastAccessTime_DisplayName")>
  <CategoryOrderAttribute("Global_Category_Output", 2),
   [Description]("GetFileAttributes_LastAccessTime_Description")>
  <PropertyOrderAttribute(9)> <Variable(True)>
  Public Property LastAccessTime As String

#Region "Run()"

  ''' <summary>
  ''' Variables are written in the order Readonly, Hidden, System, Encrypted, Archive, Directory,
  ''' then the three times, so if a later step throws, the variables already written keep their new
  ''' values.
  ''' </summary>
  Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
    ' :: Ueberpruefen, ob eine Datei angegeben wurde.
    If ((File Is Nothing) OrElse (File.Length = 0)) Then
      ' This check sits outside the Try, so this exception reaches the caller without passing
      ' through the Catch below.
      Throw New ApplicationException(My.Resources.Language.GetFileAttributes_Msg_FileWasNotSubmitted)
    End If

    Try
      ' :: Aufloesen des uebergebenen Variablennamens und ueberpruefen, ob der Wert fuer Datei vorhanden ist.
      Dim strFile As String = context.Variable.Resolve(File)

      ' Thrown inside the Try, so the Catch replaces it with a new ApplicationException carrying
      ' the same message.
      If ((strFile Is Nothing) OrElse (strFile.Length = 0)) Then
        Throw New ApplicationException(My.Resources.Language.FileAttributes_Msg_NoFileInVariable)
      End If

      ' :: Datei-Informationen abholen
      Dim attributes As FileAttributes = IO.File.GetAttributes(strFile)

      ' Each flag is tested with a bitwise And against the attribute mask. For example, a mask of
      ' ReadOnly Or Archive (1 + 32 = 33) And ReadOnly (1) gives 1, which is nonzero and yields
      ' the true text. Hidden (2) gives 0 and yields the false text.
      If (([Readonly] IsNot Nothing) AndAlso ([Readonly].Length > 0)) Then
        context.Variable.Set([Readonly], GetTrueFalse(((attributes And FileAttributes.ReadOnly) <> 0)))
      End If

      If ((Hidden IsNot Nothing) AndAlso (Hidden.Length > 0)) Then
        context.Variable.Set(Hidden, GetTrueFalse(((attributes And FileAttributes.Hidden) <> 0)))
      End If

      If (([System] IsNot Nothing) AndAlso ([System].Length > 0)) Then
        context.Variable.Set([System], GetTrueFalse(((attributes And FileAttributes.System) <> 0)))
      End If

      If ((Encrypted IsNot Nothing) AndAlso (Encrypted.Length > 0)) Then
        context.Variable.Set(Encrypted, GetTrueFalse(((attributes And FileAttributes.Encrypted) <> 0)))
      End If

      If ((Archive IsNot Nothing) AndAlso (Archive.Length > 0)) Then
        context.Variable.Set(Archive, GetTrueFalse(((attributes And FileAttributes.Archive) <> 0)))
      End If

      ' GetAttributes also accepts a folder path, so a resolved folder sets this flag to the true
      ' text instead of failing.
      If ((Directory IsNot Nothing) AndAlso (Directory.Length > 0)) Then
        context.Variable.Set(Directory, GetTrueFalse(((attributes And FileAttributes.Directory) <> 0)))
      End If


      ' Each timestamp is read with its own call only when its output is requested; the DateTime
      ' is local time and is formatted with the culture's general pattern.
      If ((CreationTime IsNot Nothing) AndAlso (CreationTime.Length > 0)) Then
        Dim output As DateTime = IO.File.GetCreationTime(strFile)
        context.Variable.Set(CreationTime, output.ToString(Threading.Thread.CurrentThread.CurrentCulture))
      End If

      If ((LastWriteTime IsNot Nothing) AndAlso (LastWriteTime.Length > 0)) Then
        Dim output As DateTime = IO.File.GetLastWriteTime(strFile)
        context.Variable.Set(LastWriteTime, output.ToString(Threading.Thread.CurrentThread.CurrentCulture))
      End If

      If ((LastAccessTime IsNot Nothing) AndAlso (LastAccessTime.Length > 0)) Then
        Dim output As DateTime = IO.File.GetLastAccessTime(strFile)
        context.Variable.Set(LastAccessTime, output.ToString(Threading.Thread.CurrentThread.CurrentCulture))
      End If

    Catch ex As Exception

      ' Any exception, including those thrown above, leaves here as a plain ApplicationException
      ' holding only the message; the original exception is not attached as the inner exception.
      Throw New ApplicationException(ex.Message)

    End Try
  End Sub

#End Region

#Region "GetTrueFalse()"

  ''' <summary>
  ''' Maps the flag to the localized true or false text from the resources, so the stored variables
  ''' always hold strings.
  ''' </summary>
  Private Function GetTrueFalse(ByVal b As Boolean) As String

    If (b) Then
      Return My.Resources.Language.Attribute_True
    Else
      Return My.Resources.Language.Attribute_False
    End If

  End Function

#End Region

End Class
