''' <summary>
''' Four actions export the current ME10 drawing over DDE, as BMP, DXF, PDF or TIF files. Each
''' action holds its settings as text, and its Run checks the connection name, gets an NDde
''' DdeClient from ME10Connection.Get, resolves the other settings through context.Variable, and
''' sends a fixed sequence of ME10 command strings with DdeClient.Execute. The BMP, TIF and DXF
''' actions end with an END command. The PDF action instead builds a plot setup in ME10 local
''' variables and ends with Plot_plot. Any failure inside Run, including the two guard checks,
''' leaves as an ApplicationException that carries only the original message.
''' </summary>
<Interfaces.Action("{76BD3A72-9173-4C87-B130-AD8C1915C8CB}", Name:="ME10_SaveBMPfile", Title:="ME10_SAVEBMP_TITLE", Description:="ME10_SAVEBMP_DESCRITPION", Category:="ME10_SAVEBMP_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10SaveAsBMP : Implements Interfaces.IAction

    ''' <summary>
    ''' _ME10 selects which connection ME10Connection.Get returns. It starts as "ME10", the same
    ''' value the DefaultValue attribute reports, so an untouched action matches its displayed
    ''' default.
    ''' </summary>
    Private _ME10 As String = "ME10"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_CONNECTION"), System.ComponentModel.Description("ME10_CONNECTION_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <System.ComponentModel.DefaultValue("ME10")>
    <Interfaces.Required()>
    <Interfaces.Variable(True)>
    Public Property ME10 As String
        Get
            Return Me._ME10
        End Get
        Set(value As String)
            Me._ME10 = value
        End Set
    End Property

    ''' <summary>
    ''' _BMPPath starts empty. Run passes it through context.Variable.Resolve and puts the resolved
    ''' text into the command, not this raw value.
    ''' </summary>
    Private _BMPPath As String = ""
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_SAVEBMPPATH"), System.ComponentModel.Description("ME10_SAVEBMPPATH_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property BMPPath As String
        Get
            Return Me._BMPPath
        End Get
        Set(value As String)
            Me._BMPPath = value
        End Set
    End Property

    ''' <summary>
    ''' _Timeout is kept as text so it can be resolved like the other inputs. Run converts the
    ''' resolved text to Long and then to Integer, so "60000" reaches each Execute call as 60000,
    ''' which NDde treats as milliseconds.
    ''' </summary>
    Private _Timeout As String = "60000"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_TIMEOUT"), System.ComponentModel.Description("ME10_TIMEOUT_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property Timeout() As String
        Get
            Return Me._Timeout
        End Get
        Set(ByVal value As String)
            Me._Timeout = value
        End Set
    End Property

    Public Sub Run(ByVal context As Interfaces.IRunContext,
                   ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run


        ' The guard throws also sit inside this Try, so the Catch rewraps their localized messages
        ' too.
        Try

            ' An empty or Nothing connection name stops the run before any DDE traffic is sent.
            If Me.ME10 Is Nothing OrElse Me.ME10.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            Dim pServer As NDde.Client.DdeClient = ME10Connection.Get(context, Me.ME10)
            ' Checking for Nothing here gives a localized message instead of a
            ' NullReferenceException at the first Execute call.
            If pServer Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' A non-numeric resolved timeout fails at this conversion. A value above
            ' Integer.MaxValue still fits in Long but overflows at the narrowing CType in the next
            ' Execute, so "3000000000" fails there rather than here.
            Dim intTimeout As Long = CType(context.Variable.Resolve(Me.Timeout), Long)
            Dim pFilePath As String = String.Empty

            pFilePath = context.Variable.Resolve(Me.BMPPath)
            ' The whole ME10 command is sent as one string, with the resolved path placed between
            ' single quotes, so C:\out\a.bmp is sent as ... del_old 'C:\out\a.bmp'.
            pServer.Execute("BITMAP_TO_FILE BMP PORT CURRENT del_old '" & pFilePath & "'", CType(intTimeout, Integer))
            ' END goes out as a separate Execute only after the bitmap command returns. Each call
            ' has its own full timeout, so the worst-case wait is twice the timeout.
            pServer.Execute("END", CType(intTimeout, Integer))

        Catch ex As Exception
            ' Only ex.Message is carried over. The original exception type and stack trace are not
            ' kept, so callers can tell failures apart only by their message text.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class


''' <summary>
''' Follows the same flow as the BMP action, but stores the drawing as DXF and sends a log purge
''' before END.
''' </summary>
<Interfaces.Action("{BA53D918-F99F-409D-BD11-285664316EAF}", Name:="ME10_SaveDXFfile", Title:="ME10_SAVEDXF_TITLE", Description:="ME10_SAVEDXF_DESCRITPION", Category:="ME10_SAVEDXF_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10SaveAsDXF : Implements Interfaces.IAction

    Private _ME10 As String = "ME10"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_CONNECTION"), System.ComponentModel.Description("ME10_CONNECTION_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <System.ComponentModel.DefaultValue("ME10")>
    <Interfaces.Required()>
    <Interfaces.Variable(True)>
    Public Property ME10 As String
        Get
            Return Me._ME10
        End Get
        Set(value As String)
            Me._ME10 = value
        End Set
    End Property

    ''' <summary>
    ''' _DXFPath starts empty. Its resolved value becomes the quoted file name in the STORE DXF
    ''' command.
    ''' </summary>
    Private _DXFPath As String = ""
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_SAVEDXFPATH"), System.ComponentModel.Description("ME10_SAVEDXFPATH_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property DXFPath As String
        Get
            Return Me._DXFPath
        End Get
        Set(value As String)
            Me._DXFPath = value
        End Set
    End Property

    Private _Timeout As String = "60000"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_TIMEOUT"), System.ComponentModel.Description("ME10_TIMEOUT_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property Timeout() As String
        Get
            Return Me._Timeout
        End Get
        Set(ByVal value As String)
            Me._Timeout = value
        End Set
    End Property

    Public Sub Run(ByVal context As Interfaces.IRunContext,
                   ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run


        Try

            If Me.ME10 Is Nothing OrElse Me.ME10.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            Dim pServer As NDde.Client.DdeClient = ME10Connection.Get(context, Me.ME10)
            If pServer Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' Converted once here, then narrowed to Integer for each of the three Execute calls,
            ' so the total wait can reach three timeouts.
            Dim intTimeout As Long = CType(context.Variable.Resolve(Me.Timeout), Long)
            Dim pFilePath As String = String.Empty

            pFilePath = context.Variable.Resolve(Me.DXFPath)
            ' The STORE DXF options and the closing EXECUTE_IMMEDIATE_END travel in this single
            ' string, with the path between single quotes.
            pServer.Execute("STORE DXF V1015 ALL DEL_OLD '" & pFilePath & "' EXECUTE_IMMEDIATE_END", CType(intTimeout, Integer))
            ' This runs only after the store call has returned, so a failure reported from here
            ' comes after the store command was already sent.
            pServer.Execute("PURGE_FILE '*.log' CONFIRM", CType(intTimeout, Integer))
            pServer.Execute("END", CType(intTimeout, Integer))

        Catch ex As Exception
            ' Rewraps the failure as the other actions do, keeping only the message.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class

''' <summary>
''' Exports through ME10 plotting rather than a bitmap or store command. It measures the drawing in
''' ME10 local variables, sizes the plot format from those values, and plots to a file name prefix.
''' </summary>
<Interfaces.Action("{BCB2D612-D5FD-4FC2-9B14-F31BE471FC86}", Name:="ME10_SavePDFfile", Title:="ME10_SAVEPDF_TITLE", Description:="ME10_SAVEPDF_DESCRITPION", Category:="ME10_SAVEPDF_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10SaveAsPDF : Implements Interfaces.IAction

    Private _ME10 As String = "ME10"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_CONNECTION"), System.ComponentModel.Description("ME10_CONNECTION_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <System.ComponentModel.DefaultValue("ME10")>
    <Interfaces.Required()>
    <Interfaces.Variable(True)>
    Public Property ME10 As String
        Get
            Return Me._ME10
        End Get
        Set(value As String)
            Me._ME10 = value
        End Set
    End Property

    ''' <summary>
    ''' _PDFPath is sent as Sys_plot_filename_prefix, not as an argument of an export command as in
    ''' the other actions.
    ''' </summary>
    Private _PDFPath As String = ""
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_SAVEPDFPATH"), System.ComponentModel.Description("ME10_SAVEPDFPATH_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property PDFPath As String
        Get
            Return Me._PDFPath
        End Get
        Set(value As String)
            Me._PDFPath = value
        End Set
    End Property

    ''' <summary>
    ''' _WithColors is a Boolean. Run turns it into the text "True" or "False" to resolve it, then
    ''' converts the result back. Leaving it False switches on black-and-white plotting.
    ''' </summary>
    Private _WithColors As Boolean = False
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_SAVEPDFCOLORS"), System.ComponentModel.Description("ME10_SAVEPDFCOLORS_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property WithColors As Boolean
        Get
            Return Me._WithColors
        End Get
        Set(value As Boolean)
            Me._WithColors = value
        End Set
    End Property


    Private _Timeout As String = "60000"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_TIMEOUT"), System.ComponentModel.Description("ME10_TIMEOUT_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property Timeout() As String
        Get
            Return Me._Timeout
        End Get
        Set(ByVal value As String)
            Me._Timeout = value
        End Set
    End Property

    Public Sub Run(ByVal context As Interfaces.IRunContext,
                   ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run


        Try

            If Me.ME10 Is Nothing OrElse Me.ME10.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            Dim pServer As NDde.Client.DdeClient = ME10Connection.Get(context, Me.ME10)
            If pServer Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' Every one of the many Execute calls below reuses this value, so a full run can wait
            ' far longer than one timeout.
            Dim intTimeout As Long = CType(context.Variable.Resolve(Me.Timeout), Long)
            Dim pFilePath As String = String.Empty

            pFilePath = context.Variable.Resolve(Me.PDFPath)
            ' This is a round trip through String: False becomes "False", Resolve returns text,
            ' and CType turns that text back into a Boolean. Resolved text that is neither a
            ' Boolean word nor a number throws here.
            Dim bWithColors As Boolean = CType(context.Variable.Resolve(CType(Me.WithColors, String)), Boolean)

            ' The LOCAL declarations must come before the LET commands that assign them. All six
            ' names exist only in ME10 and are used by later commands in this same run.
            pServer.Execute("LOCAL I", CType(intTimeout, Integer))
            pServer.Execute("LOCAL PDFPoint_ll", CType(intTimeout, Integer))
            pServer.Execute("LOCAL PDFPoint_ur", CType(intTimeout, Integer))
            pServer.Execute("LOCAL PDFScale", CType(intTimeout, Integer))
            pServer.Execute("LOCAL PDFWidth", CType(intTimeout, Integer))
            pServer.Execute("LOCAL PDFHeight", CType(intTimeout, Integer))
            ' Each INQ_ENV is followed by the INQ reads that depend on it. The sequence pairs INQ
            ' 101 and INQ 102 with INQ_ENV 7, and INQ 4 with INQ_ENV 6, so moving lines across
            ' these calls changes which values are read.
            pServer.Execute("INQ_ENV 7", CType(intTimeout, Integer))
            pServer.Execute("LET PDFPoint_ll (INQ 101)", CType(intTimeout, Integer))
            pServer.Execute("LET PDFPoint_ur (INQ 102)", CType(intTimeout, Integer))
            pServer.Execute("INQ_ENV 6", CType(intTimeout, Integer))
            pServer.Execute("LET PDFScale (INQ 4)", CType(intTimeout, Integer))
            ' Width and height are the X and Y extents of PDFPoint_ur minus PDFPoint_ll,
            ' multiplied by PDFScale. For example, an X difference of 400 with PDFScale 0.5 gives
            ' PDFWidth 200.
            pServer.Execute("LET PDFWidth ((X_OF (PDFPoint_ur-PDFPoint_ll))*PDFScale)", CType(intTimeout, Integer))
            pServer.Execute("LET PDFHeight  ((Y_OF (PDFPoint_ur-PDFPoint_ll))*PDFScale)", CType(intTimeout, Integer))


            ' The plot settings are sent before PLOT_FORMAT and Plot_plot so they are in place
            ' when the plot runs.
            pServer.Execute(" PLOTTER_TYPE 'PDF_GENERIC'", CType(intTimeout, Integer))
            pServer.Execute("Set_sys_plot_rot 0", CType(intTimeout, Integer))
            pServer.Execute("Set_sys_plot_center ON", CType(intTimeout, Integer))
            pServer.Execute("Set_sys_plot_plotscale 1", CType(intTimeout, Integer))
            pServer.Execute("Set_sys_plot_source ALL", CType(intTimeout, Integer))
            pServer.Execute("Set_sys_plot_as_displayed 0", CType(intTimeout, Integer))
            pServer.Execute("Plot_norm_video", CType(intTimeout, Integer))
            ' 12 is added to each side before the size check below, so the example width of 200
            ' becomes 212.
            pServer.Execute("LET PDFWidth (PDFWidth + 12)", CType(intTimeout, Integer))
            pServer.Execute("LET PDFHeight (PDFHeight + 12)", CType(intTimeout, Integer))
            ' ME10 caps oversized formats itself: if either side exceeds 1189, a wider-than-tall
            ' plot becomes 1189 by 841, otherwise 841 by 1189, and plotscale changes from 1 to 0.
            ' For example, 1300 by 600 gives 1189 by 841, 1200 by 1200 takes the ELSE branch and
            ' gives 841 by 1189, and 212 by 150 is left unchanged.
            pServer.Execute("  IF ((PDFWidth > 1189) OR (PDFHeight > 1189)) IF (PDFWidth > PDFHeight) LET PDFWidth 1189 LET PDFHeight 841 ELSE LET PDFWidth 841 LET PDFHeight 1189 END_IF Set_sys_plot_plotscale 0 END_IF", CType(intTimeout, Integer))
            ' Uses the possibly capped PDFWidth and PDFHeight, so this must follow the two
            ' additions and the cap.
            pServer.Execute("PLOT_FORMAT PDFWidth PDFHeight", CType(intTimeout, Integer))
            ' The resolved path becomes the file name prefix for the plot output, placed between
            ' single quotes.
            pServer.Execute("LET Sys_plot_filename_prefix '" & pFilePath & "'", CType(intTimeout, Integer))
            pServer.Execute("TRAP_ERROR", CType(intTimeout, Integer))
            ' Colors are left as they are when bWithColors is True. Only the False case sends a
            ' command.
            If bWithColors = False Then
                pServer.Execute("Plot_black_and_white", CType(intTimeout, Integer))
            End If

            ' Plot_plot comes last so it runs with every setting above. This action sends no END
            ' after it.
            pServer.Execute("Plot_plot", CType(intTimeout, Integer))

        Catch ex As Exception
            ' Rewraps the failure as the other actions do. Any ME10 commands that ran before the
            ' failure remain in effect.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class

''' <summary>
''' Identical to the BMP action except that BITMAP_TO_FILE is sent with TIF as the format.
''' </summary>
<Interfaces.Action("{F8413573-73EF-466D-8893-5AD8922E0DDC}", Name:="ME10_SaveTIFfile", Title:="ME10_SAVETIF_TITLE", Description:="ME10_SAVETIF_DESCRITPION", Category:="ME10_SAVETIF_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10SaveAsTif : Implements Interfaces.IAction

    Private _ME10 As String = "ME10"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_CONNECTION"), System.ComponentModel.Description("ME10_CONNECTION_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <System.ComponentModel.DefaultValue("ME10")>
    <Interfaces.Required()>
    <Interfaces.Variable(True)>
    Public Property ME10 As String
        Get
            Return Me._ME10
        End Get
        Set(value As String)
            Me._ME10 = value
        End Set
    End Property

    ''' <summary>
    ''' _TIFPath starts empty and is resolved in Run before it is quoted into the bitmap command.
    ''' </summary>
    Private _TIFPath As String = ""
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_SAVETIFPATH"), System.ComponentModel.Description("ME10_SAVETIFPATH_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property TIFPath As String
        Get
            Return Me._TIFPath
        End Get
        Set(value As String)
            Me._TIFPath = value
        End Set
    End Property


    Private _Timeout As String = "60000"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_TIMEOUT"), System.ComponentModel.Description("ME10_TIMEOUT_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property Timeout() As String
        Get
            Return Me._Timeout
        End Get
        Set(ByVal value As String)
            Me._Timeout = value
        End Set
    End Property

    Public Sub Run(ByVal context As Interfaces.IRunContext,
                   ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run


        Try

            If Me.ME10 Is Nothing OrElse Me.ME10.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            Dim pServer As NDde.Client.DdeClient = ME10Connection.Get(context, Me.ME10)
            If pServer Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' Same conversion as in the other actions: "60000" gives 60000, which is used for both
            ' Execute calls.
            Dim intTimeout As Long = CType(context.Variable.Resolve(Me.Timeout), Long)
            Dim pFilePath As String = String.Empty

            pFilePath = context.Variable.Resolve(Me.TIFPath)
            ' Same command shape as the BMP action, with TIF as the format word and the resolved
            ' path between single quotes.
            pServer.Execute("BITMAP_TO_FILE TIF PORT CURRENT del_old '" & pFilePath & "'", CType(intTimeout, Integer))
            ' END is sent only after the bitmap command returns.
            pServer.Execute("END", CType(intTimeout, Integer))

        Catch ex As Exception
            ' Only the message is carried over into the new exception.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
