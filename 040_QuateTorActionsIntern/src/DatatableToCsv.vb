' Writes the rows of a DataTable held in a run-context variable to a delimited text file, with an
' optional header row, and can keep the existing file content. Run checks the settings and
' resolves the file name, delimiter and qualifiers through the context's variables. It then builds
' the whole file content in one StringBuilder and writes it with a single call. ReadText and the
' write step map TextEncoding the same way, so an appended file is read back in the encoding it
' will be rewritten in. In append mode the old content is read in full and the file is rewritten
' as a whole.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.IO
Imports System.Text


<Interfaces.Action("{31DDB6DD-7A5D-4D6B-9ABF-E1CEB9AC6506}", _
    Name:="DatatableToCsv", _
    Title:="DatatableToCsv_DisplayName", _
    Description:="DatatableToCsv_Description", _
    Category:="Global_Category_Csv", _
    Position:=2, _
    AllowSubAction:=False _
)> _
Public Class DatatableToCsv
    Implements IAction

    ''' <summary>
    ''' The variable name is checked before the lookup. The file name and delimiter are checked on
    ''' their raw, unresolved values, so a setting that resolves to an empty string still passes
    ''' these checks.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run


        If Me.Datatable Is Nothing OrElse Me.Datatable.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.DatatableToCsv_Msg_NoResultListVariable)
        End If

        Dim myDataTable As Data.DataTable
        Try
            ' A variable holding Nothing passes this cast, so it is checked separately below.
            myDataTable = CType(context.Variable.[Get](Me.Datatable), Data.DataTable)
        Catch ex As Exception
            ' Any failure of the lookup or the cast, such as a variable holding some other type,
            ' is reported with the variable's name in the message.
            Throw New ApplicationException(String.Format(My.Resources.Language.DatatableToCsv_Msg_NoResultlistInVariable, Me.Datatable))
        End Try

        If Me.FileName Is Nothing OrElse Me.FileName.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.DatatableToCsv_Msg_NoFileName)
        End If

        If Me.Delimiter Is Nothing OrElse Me.Delimiter.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.DatatableToCsv_Msg_NoDelimiter)
        End If
        If myDataTable Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.DatatableToCsv_Msg_NoResultlistInVariable, Me.Datatable))
        End If

        Dim mVariable As Interfaces.IVariable = context.Variable

        ' Resolve variables
        Dim mFilename As String = mVariable.Resolve(Me.FileName)
        Dim mDelimiter As String = mVariable.Resolve(Me.Delimiter)
        Dim mTextQualifierStart As String = mVariable.Resolve(Me.TextQualifierStart)
        Dim mTextQualifierEnd As String = mVariable.Resolve(Me.TextQualifierEnd)
        ' mAppend is a local copy because it is cleared below when the existing file is blank, and
        ' that lets a header be written even though Append is set.
        Dim mAppend As Boolean = Me.Append
        Dim sb As New StringBuilder

        ' bestehende Datei laden
        If mAppend AndAlso File.Exists(mFilename) Then
            ' Trim strips leading and trailing whitespace, line breaks included. A file holding
            ' only blank lines therefore counts as empty and is overwritten. For other content the
            ' trailing line break is removed and replaced by one Environment.NewLine before the
            ' new rows.
            Dim exist As String = Me.ReadText(mFilename).Trim
            If String.IsNullOrEmpty(exist) Then
                mAppend = False
            Else
                sb.Append(exist)
                If Not exist.EndsWith(Environment.NewLine) Then
                    sb.Append(Environment.NewLine)
                End If
            End If
        End If

        ' Column Header
        ' Only if the file is not appended.
        If Me.ColumHeaders Then
            ' Headers are skipped only when appending to an existing, non-empty file. An existing
            ' but blank file reaches this point with mAppend False and gets a header.
            If Not mAppend OrElse Not File.Exists(mFilename) Then
                For Each mColumn As Data.DataColumn In myDataTable.Columns
                    Dim mValue As String = mColumn.ColumnName
                    ' Embedded double quotes are doubled only when both qualifiers are exactly one
                    ' double quote: the value He said "hi" becomes "He said ""hi""". With any
                    ' other qualifiers the text is written unchanged.
                    If mTextQualifierStart.Equals("""") AndAlso mTextQualifierEnd.Equals("""") Then
                        mValue = mValue.Replace("""", """""")
                    End If
                    sb.Append(mTextQualifierStart)
                    sb.Append(mValue)
                    sb.Append(mTextQualifierEnd)
                    ' Every field, the last one included, is followed by the delimiter. The
                    ' trailing one is turned into the line break below.
                    sb.Append(mDelimiter)
                Next

                ' A delimiter that resolves to Nothing or an empty string leaves the fields
                ' unseparated, and the line is simply terminated.
                If String.IsNullOrEmpty(mDelimiter) Then
                    sb.Append(Environment.NewLine)
                Else
                    ' Replace is limited to the last mDelimiter.Length characters, so only the
                    ' final delimiter changes: with ";" the header a;b; becomes a;b followed by a
                    ' newline. The same works for multi-character delimiters.
                    sb.Replace(mDelimiter, Environment.NewLine, sb.Length - mDelimiter.Length, mDelimiter.Length)
                End If
            End If
        End If

        ' Liste durchlaufen und Datenreihen erzeugen
        For Each mRow As Data.DataRow In myDataTable.Rows
            ' ItemArray yields values in column order, matching the header. ToString turns DBNull
            ' into an empty string and formats numbers and dates with the current culture.
            For Each mValue As Object In mRow.ItemArray
                Dim v As String = mValue.ToString
                If mTextQualifierStart.Equals("""") AndAlso mTextQualifierEnd.Equals("""") Then
                    v = v.Replace("""", """""")
                End If
                sb.Append(mTextQualifierStart)
                sb.Append(v)
                sb.Append(mTextQualifierEnd)
                sb.Append(mDelimiter)
            Next

            If String.IsNullOrEmpty(mDelimiter) Then
                sb.Append(Environment.NewLine)
            Else
                ' This is the same trailing-delimiter replacement as for the header. A table with
                ' no rows adds nothing after the header and any kept content.
                sb.Replace(mDelimiter, Environment.NewLine, sb.Length - mDelimiter.Length, mDelimiter.Length)
            End If
        Next

        ' Textdaten vorbereiten
        Dim data As String = sb.ToString

        ' Textkodierung festlegen
        Dim encoding As Encoding = Encoding.Unicode
        ' Unicode stays as the fallback for any value not listed, including Utf8WithoutBom; for
        ' that choice the encoding object is not used.
        Try
            Select Case Me.TextEncoding
                Case TextEncodingEnum.Unicode
                    encoding = Encoding.Unicode
                Case TextEncodingEnum.BigEndianUnicode
                    encoding = Encoding.BigEndianUnicode
                Case TextEncodingEnum.Ansi
                    ' Encoding.Default is the system's ANSI code page on .NET Framework, so the
                    ' output depends on the machine's settings.
                    encoding = Encoding.Default
                Case TextEncodingEnum.Ascii
                    encoding = Encoding.ASCII
                Case TextEncodingEnum.Utf7
                    encoding = Encoding.UTF7
                Case TextEncodingEnum.Utf8
                    encoding = Encoding.UTF8
                Case TextEncodingEnum.Utf32
                    encoding = Encoding.UTF32
            End Select

            ' File.WriteAllText without an encoding argument writes UTF-8 with no byte order mark.
            ' Passing Encoding.UTF8 explicitly writes a BOM, and that is the difference between
            ' the Utf8 and Utf8WithoutBom choices.
            If TextEncoding = TextEncodingEnum.Utf8WithoutBom Then
                File.WriteAllText(mFilename, data)
            Else
                File.WriteAllText(mFilename, data, encoding)
            End If

        Catch ex As Exception
            ' Callers receive an ApplicationException that carries only the message of the I/O or
            ' encoding error.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

#Region "Properties"
    ''' <summary>
    ''' Reads the whole existing file for append mode. The decoder is chosen by the same
    ''' TextEncoding mapping as in Run, so reading and writing match.
    ''' </summary>
    Private Function ReadText([file] As String) As String
        Dim encoding As Encoding = Encoding.Unicode
        Try
            Select Case Me.TextEncoding
                Case TextEncodingEnum.Unicode
                    encoding = Encoding.Unicode
                Case TextEncodingEnum.BigEndianUnicode
                    encoding = Encoding.BigEndianUnicode
                Case TextEncodingEnum.Ansi
                    encoding = Encoding.Default
                Case TextEncodingEnum.Ascii
                    encoding = Encoding.ASCII
                Case TextEncodingEnum.Utf7
                    encoding = Encoding.UTF7
                Case TextEncodingEnum.Utf8
                    encoding = Encoding.UTF8
                Case TextEncodingEnum.Utf32
                    encoding = Encoding.UTF32
            End Select

            If TextEncoding = TextEncodingEnum.Utf8WithoutBom Then
                ' Without an encoding argument ReadAllText decodes as UTF-8, but a byte order mark
                ' in the file still takes precedence.
                Return IO.File.ReadAllText([file])
            Else
                Return IO.File.ReadAllText([file], encoding)
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Holds a variable name, not the data; Run looks it up in context.Variable and expects a
    ''' DataTable there. The default comes from the resource text.
    ''' </summary>
    Private _Datatable As String = My.Resources.Language.DatatableToCsv_Datatable_DefaultValue
    ''' <summary>
    ''' Name of the DataTable to transfer.
    ''' </summary>
    <DisplayName("DatatableToCsv_Datatable_DisplayName")>
    <Description("DatatableToCsv_Datatable_Description")>
    <DefaultValue("DatatableToCsv_Datatable_DefaultValue")>
    <Interfaces.PropertyOrder(0)>
    <CategoryOrder("Global_Category_Input", 1)>
    <Interfaces.Variable(True)>
    <Interfaces.Required()>
    Public Property Datatable As String
        Get
            Return _Datatable
        End Get
        Set(value As String)
            _Datatable = value
        End Set
    End Property

    ''' <summary>
    ''' Run resolves this value as a variable expression but rejects an empty raw value before doing
    ''' so.
    ''' </summary>
    Private _Delimiter As String = ";"
    ''' <summary>
    ''' Seperate columns with the delimiter.
    ''' </summary>
    <DisplayName("DatatableToCsv_Delimiter_DisplayName")>
    <Description("DatatableToCsv_Delimiter_Description")>
    <DefaultValue(";")>
    <Interfaces.PropertyOrder(1)>
    <CategoryOrder("Global_Category_Input", 1)>
    <Interfaces.Variable(AllowConstant:=False)>
    <Interfaces.Required()>
    Public Property Delimiter As String
        Get
            Return _Delimiter
        End Get
        Set(value As String)
            _Delimiter = value
        End Set
    End Property

    ''' <summary>
    ''' The default pair of double quotes, together with TextQualifierEnd, turns on quote doubling
    ''' in Run. The qualifiers are written around every field, numbers included.
    ''' </summary>
    Private _TextQualifierStart As String = """"
    ''' <summary>
    ''' Text surrounds the start of all Text fields.
    ''' </summary>
    <DisplayName("DatatableToCsv_TextQualifierStart_DisplayName")>
    <Description("DatatableToCsv_TextQualifier_Description")>
    <DefaultValue("""")>
    <Interfaces.PropertyOrder(2)>
    <CategoryOrder("Global_Category_Input", 1)>
    <Interfaces.Variable(AllowConstant:=False)>
    Public Property TextQualifierStart As String
        Get
            Return _TextQualifierStart
        End Get
        Set(value As String)
            _TextQualifierStart = value
        End Set
    End Property

    Private _TextQualifierEnd As String = """"
    ''' <summary>
    ''' Text surrounds the end of all Text fields.
    ''' </summary>
    <DisplayName("DatatableToCsv_TextQualifierEnd_DisplayName")>
    <Description("DatatableToCsv_TextQualifier_Description")>
    <DefaultValue("""")>
    <Interfaces.PropertyOrder(3)>
    <CategoryOrder("Global_Category_Input", 1)>
    <Interfaces.Variable(AllowConstant:=False)>
    Public Property TextQualifierEnd As String
        Get
            Return _TextQualifierEnd
        End Get
        Set(value As String)
            _TextQualifierEnd = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Run writes a row of column names unless it is appending to an existing, non-empty
    ''' file.
    ''' </summary>
    Private _ColumHeaders As Boolean = True
    ''' <summary>
    ''' Columname
    ''' </summary>
    <DisplayName("DatatableToCsv_ColumHeaders_DisplayName")>
    <Description("DatatableToCsv_ColumHeaders_Description")>
    <DefaultValue(True)>
    <Interfaces.PropertyOrder(4)>
    <CategoryOrder("Global_Category_Input", 1)>
    <Interfaces.Variable(AllowConstant:=False)>
    Public Property ColumHeaders As Boolean
        Get
            Return _ColumHeaders
        End Get
        Set(value As Boolean)
            _ColumHeaders = value
        End Set
    End Property

    ''' <summary>
    ''' Utf8 and Utf8WithoutBom differ only in whether Run writes a byte order mark and in which
    ''' decoder ReadText uses.
    ''' </summary>
    Public Enum TextEncodingEnum
        <Description("Unicode")>
        Unicode = 0
        <Description("ANSI")>
        Ansi = 1
        <Description("ASCII")>
        Ascii = 2
        <Description("UTF-7")>
        Utf7 = 3
        <Description("UTF-8-BOM")>
        Utf8 = 4
        <Description("UTF-32")>
        Utf32 = 5
        <Description("Big-Endian-Unicode")>
        BigEndianUnicode = 6
        <Description("UTF-8")>
        Utf8WithoutBom = 7
    End Enum

    Private _TextEncoding As TextEncodingEnum = TextEncodingEnum.Unicode
    ''' <summary>
    ''' File Encoding used to write the Csv data.
    ''' </summary>
    <DisplayName("DatatableToCsv_Encoding_DisplayName")>
    <Description("DatatableToCsv_Encoding_Description")>
    <PropertyOrder(5)>
    <CategoryOrder("Global_Category_Input", 1)>
    Public Property TextEncoding As TextEncodingEnum
        Get
            Return _TextEncoding
        End Get
        Set(value As TextEncodingEnum)
            _TextEncoding = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Run reads and keeps the file's current content. A missing or blank file is
    ''' written fresh, with a header if ColumHeaders is set.
    ''' </summary>
    Private _Append As Boolean = False
    ''' <summary>
    ''' Add to the existing file an exists.
    ''' </summary>
    <DisplayName("DatatableToCsv_Append_DisplayName")>
    <Description("DatatableToCsv_Append_Description")>
    <PropertyOrder(6)>
    <CategoryOrder("Global_Category_Input", 1)>
    Public Property Append As Boolean
        Get
            Return _Append
        End Get
        Set(value As Boolean)
            _Append = value
        End Set
    End Property

    ''' <summary>
    ''' Run rejects an empty raw value, then writes to the resolved path and replaces any file
    ''' already there.
    ''' </summary>
    Private _FileName As String = ""
    ''' <summary>
    ''' FileName of the CSV File
    ''' </summary>
    <DisplayName("DatatableToCsv_FileName_DisplayName")>
    <Description("DatatableToCsv_FileName_Description")>
    <Interfaces.PropertyOrder(0)>
    <CategoryOrder("Global_Category_Output", 2)>
    <Interfaces.Variable(AllowConstant:=False)>
    <Interfaces.Required()>
    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
        End Set
    End Property

#End Region
End Class
