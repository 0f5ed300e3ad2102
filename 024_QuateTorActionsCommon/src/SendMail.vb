' Sends one e-mail over SMTP from settings edited in a property grid, where each text field may
' hold variable placeholders that the run context resolves. Run first rejects a missing server,
' port, receiver or sender and a port that is not a number. It then reads the address and
' attachment fields either as whole variables, which may yield lists, or as resolved text. The
' first receiver goes into the MailMessage constructor; the rest, plus copies, blind copies and
' attachment files, are added afterwards. Both the SmtpClient and the message are disposed after
' the single Send call.
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Mail
Imports QuateTor.Interfaces

<ActionAttribute("{C26C0C8A-F95C-486C-A33E-6B436B742CEB}", Name:="SendMail", Title:="SendMail_Title", Description:="SendMail_Description", Category:="Global_Category_Message", UseTimeout:=False, Position:=2)>
Public Class SendMail
    Implements IAction

    ''' <summary> Empfänger </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_receiver_DisplayName")>
    <Description("SendMail_receiver_Description")>
    <PropertyOrder(1)>
    <[Variable](False)>
    <Required>
    Public Property Receiver As String = String.Empty

    ''' <summary> Kopie </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_carboncopy_DisplayName")>
    <Description("SendMail_carboncopy_Description")>
    <PropertyOrder(2)>
    <[Variable](False)>
    Public Property CarbonCopy As String = String.Empty

    ''' <summary> Blindkopie </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_blindcarboncopy_DisplayName")>
    <Description("SendMail_blindcarboncopy_Description")>
    <PropertyOrder(3)>
    <[Variable](False)>
    Public Property BlindCarbonCopy As String = String.Empty

    ''' <summary> Absender </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_sender_DisplayName")>
    <Description("SendMail_sender_Description")>
    <PropertyOrder(4)>
    <[Variable](False)>
    <Required>
    Public Property Sender As String = String.Empty

    ''' <summary> Thema </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_subject_DisplayName")>
    <Description("SendMail_subject_Description")>
    <PropertyOrder(5)>
    <[Variable](False)>
    Public Property Subject As String = String.Empty

    ''' <summary> Text </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_text_DisplayName")>
    <Description("SendMail_text_Description")>
    <PropertyOrder(6)>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <[Variable](False)>
    Public Property Text As String = String.Empty

    ''' <summary>
    ''' MyMailPriority lists Normal, Low, High in the same order as System.Net.Mail.MailPriority (0,
    ''' 1, 2), so the CType in Run maps each value by its number; reordering the enum would change
    ''' the priority sent.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_priority_DisplayName")>
    <Description("SendMail_priority_Description")>
    <PropertyOrder(7)>
    Public Property Priority As MyMailPriority = MyMailPriority.Normal

    ''' <summary> Attachments </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SendMail_attachments_DisplayName")>
    <Description("SendMail_attachments_Description")>
    <PropertyOrder(8)>
    <[Variable](False)>
    Public Property Attachments As String = String.Empty

    ''' <summary> Server </summary>
    <CategoryOrder("SendMail_Category_Server", 2)>
    <DisplayName("SendMail_server_DisplayName")>
    <Description("SendMail_server_Description")>
    <PropertyOrder(1)>
    <[Variable](False)>
    <Required>
    Public Property Server As String = String.Empty

    ''' <summary> Port </summary>
    <CategoryOrder("SendMail_Category_Server", 2)>
    <DisplayName("SendMail_port_DisplayName")>
    <Description("SendMail_port_Description")>
    <PropertyOrder(2)>
    <[Variable](False)>
    <Required>
    Public Property Port As String = String.Empty

    ''' <summary> Benutzername </summary>
    <CategoryOrder("SendMail_Category_Server", 2)>
    <DisplayName("SendMail_username_DisplayName")>
    <Description("SendMail_username_Description")>
    <PropertyOrder(3)>
    <[Variable](False)>
    Public Property UserName As String = String.Empty

    ''' <summary> Passwort </summary>
    <CategoryOrder("SendMail_Category_Server", 2)>
    <DisplayName("SendMail_password_DisplayName")>
    <Description("SendMail_password_Description")>
    <PropertyOrder(4)>
    <PasswordPropertyText(True)>
    <[Variable](False)>
    Public Property Password As String = String.Empty

    ''' <summary> Ist die Eingabe Html? </summary>
    <CategoryOrder("SendMail_Category_Server", 2)>
    <DisplayName("SendMail_IsHtml_DisplayName")>
    <Description("SendMail_IsHtml_Description")>
    <DefaultValue(False)>
    <PropertyOrder(5)>
    Public Property IsHtml As Boolean = False

    ''' <summary> UseSsl </summary>
    <CategoryOrder("SendMail_Category_Server", 2)>
    <DisplayName("SendMail_useSsl_DisplayName")>
    <Description("SendMail_useSsl_Description")>
    <DefaultValue(True)>
    <PropertyOrder(6)>
    Public Property UseSsl As Boolean = True

    ''' <summary> Mail senden </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Dim _Port As Integer 'erweitert
        Dim mTo As MailAddress = Nothing
        Dim mFrom As MailAddress
        ' Late-bound slots: each holds either resolved text or a whole variable value such as a
        ' List(Of Object), and the code below branches on which type it got.
        Dim _Receiver, _Attachments, _Carboncopy, _BlindCarboncopy As Object
        Dim sTo() As String = Nothing

        ' Required fields are checked in the order server, port, receiver, sender, so the first
        ' missing one raises its localized message before any variable lookup or network work.
        If Server Is Nothing OrElse Server.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.SendMail_Msg_NoServer)
        End If

        If Port Is Nothing OrElse Port.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.SendMail_Msg_NoPort)
        End If

        ' Any failure while resolving or converting the port, such as non-numeric text or a value
        ' beyond Integer range, becomes the single PortIsNoInt message; "587" gives 587, while
        ' "abc" fails.
        Try
            _Port = CInt(context.Variable.Resolve(Port))
        Catch ex As Exception
            Throw New ApplicationException(My.Resources.Language.SendMail_Msg_PortIsNoInt)
        End Try

        If Receiver Is Nothing OrElse Receiver.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.SendMail_Msg_NoReceiver)
        End If

        If Sender Is Nothing OrElse Sender.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.SendMail_Msg_NoSender)
        End If
        '' Typprüfung Beginn
        With context.Variable
            If Not String.IsNullOrEmpty(Receiver) AndAlso Receiver.StartsWith("%") AndAlso Receiver.EndsWith("%") AndAlso StringCount(Receiver, "%", False) = 2 Then
                _Receiver = .Get(Receiver)
            Else
                _Receiver = .Resolve(Receiver)
            End If

            If Not String.IsNullOrEmpty(CarbonCopy) AndAlso CarbonCopy.StartsWith("%") AndAlso CarbonCopy.EndsWith("%") AndAlso StringCount(CarbonCopy, "%", False) = 2 Then
                _Carboncopy = .Get(CarbonCopy)
            Else
                _Carboncopy = .Resolve(CarbonCopy)
            End If

            If Not String.IsNullOrEmpty(BlindCarbonCopy) AndAlso BlindCarbonCopy.StartsWith("%") AndAlso BlindCarbonCopy.EndsWith("%") AndAlso StringCount(BlindCarbonCopy, "%", False) = 2 Then
                _BlindCarboncopy = .Get(BlindCarbonCopy)
            Else
                _BlindCarboncopy = .Resolve(BlindCarbonCopy)
            End If

            If Not String.IsNullOrEmpty(Attachments) AndAlso Attachments.StartsWith("%") AndAlso Attachments.EndsWith("%") AndAlso StringCount(Attachments, "%", False) = 2 Then
                _Attachments = .Get(Attachments)
            Else
                _Attachments = .Resolve(Attachments)
            End If

            ' Sender is always resolved as text and must parse as one address; a malformed value
            ' throws here, before the SMTP client is created.
            mFrom = New MailAddress(.Resolve(Sender))

            If TypeOf _Receiver Is String Then
                sTo = Split(_Receiver, ",")
                mTo = New MailAddress(sTo(0))
            Else
                ' For a list, element 0 is the constructor receiver, so the later loop starts at
                ' index 1 to avoid adding it twice.
                If TypeOf _Receiver Is List(Of Object) Then
                    mTo = New MailAddress(_Receiver(0))
                End If
            End If
        End With
        '' Typprüfung Ende
        Dim sUserName As String = context.Variable.Resolve(UserName)
        Dim sPassword As String = context.Variable.Resolve(Password)

        ' Credentials are Nothing only when both user name and password are empty; if either is
        ' given, a NetworkCredential is built even with the other part empty.
        Using smtpClient As SmtpClient = New SmtpClient() With {
            .Host = context.Variable.Resolve(Server),
            .Port = _Port, 'erweitert
            .EnableSsl = UseSsl,
            .UseDefaultCredentials = False,
            .Credentials = If(String.IsNullOrEmpty(sUserName) And String.IsNullOrEmpty(sPassword), Nothing, New NetworkCredential(sUserName, sPassword))
            }

        ' The Sender header defaults to the From address but takes the user name when that parses
        ' as an address; a user name that does not parse is ignored by the empty Catch.
        Dim mSender As MailAddress = mFrom

        If Not String.IsNullOrEmpty(sUserName) Then
            Try
                mSender = New MailAddress(sUserName)
            Catch
            End Try
        End If

        ' Subject, body and the HTML flag are resolved at send time; disposing the message also
        ' releases its attachments.
        Using mMsg As New MailMessage(mFrom, mTo) With {
            .Subject = context.Variable.Resolve(Subject),
            .Body = context.Variable.Resolve(Text),
            .IsBodyHtml = CBool(context.Variable.Resolve(IsHtml)),
            .Priority = CType(Priority, MailPriority),
            .Sender = mSender
            }
            '' Typprüfung Beginn
            '' Empfänger hinzufügen
            If TypeOf _Receiver Is String Then
                ' neue Schlaufe für alle angegebenen Empfänger, Komma als Trennung
                If sTo.Count > 1 Then
                    ' Starts at 1 because sTo(0) was already passed to the constructor.
                    For i As Integer = 1 To sTo.Count - 1
                        mMsg.To.Add(Trim(sTo(i)))
                    Next
                End If
            Else
                If TypeOf _Receiver Is List(Of Object) Then
                    ' zweite Schlaufe für alle augegebenen Empfänger, verschiedene Quellen
                    For i As Object = 1 To _Receiver.Count - 1 Step 1
                        mMsg.To.Add(_Receiver(i))
                    Next
                End If
            End If

            '' kopie hinzufügen
            If TypeOf _Carboncopy Is String Then
                If _Carboncopy <> "" Then
                    mMsg.CC.Add(_Carboncopy)
                End If
            Else
                If TypeOf _Carboncopy Is List(Of Object) Then
                    ' Unlike the receiver list, every element is added from index 0, since none
                    ' was used in the constructor.
                    For Each obj As Object In _Carboncopy
                        mMsg.CC.Add(obj)
                    Next
                End If
            End If

            '' blindkopie hinzufügen
            If TypeOf _BlindCarboncopy Is String Then
                ' Blind copies follow the copy rules: non-empty text is parsed as an address list,
                ' a List(Of Object) adds each element, any other type is ignored.
                If _BlindCarboncopy <> "" Then
                    mMsg.Bcc.Add(_BlindCarboncopy)
                End If
            Else
                If TypeOf _BlindCarboncopy Is List(Of Object) Then
                    For Each obj As Object In _BlindCarboncopy
                        mMsg.Bcc.Add(obj)
                    Next
                End If
            End If

            '' Attachments hinzufügen
            If TypeOf _Attachments Is String Then
                ' A text value is taken as one file path and not split on commas, so several files
                ' need a list variable.
                If _Attachments <> "" Then
                    mMsg.Attachments.Add(New System.Net.Mail.Attachment(_Attachments))
                End If
            Else
                ' Both List(Of Object) and List(Of String) are accepted here, each element passed
                ' late-bound to the Attachment file-name constructor.
                If TypeOf _Attachments Is List(Of Object) OrElse TypeOf _Attachments Is List(Of String) Then
                    For Each obj As Object In _Attachments
                        mMsg.Attachments.Add(New System.Net.Mail.Attachment(obj))
                    Next
                End If
            End If
            '' Typprüfung Ende

            smtpClient.Send(mMsg)
        End Using
        End Using


    End Sub

    ''' <summary>
    ''' Counts occurrences of c via a LINQ filter; when casesensitive is False both text and
    ''' character are lowered first, so StringCount("A%a", "a"c, False) returns 2.
    ''' </summary>
    Private Shared Function StringCount(ByVal text As String, ByVal c As Char, ByVal casesensitive As Boolean) As Integer
        If Not casesensitive Then
            text = text.ToLower
            c = c.ToString.ToLower.First
        End If
        Return (From ch As Char In text Where ch = c Select ch).Count
    End Function


#Region "Enums"
    ''' <summary> Mail Priority </summary>
    Public Enum MyMailPriority
        ''' <summary>standard</summary>
        <Description("SendMail_PriorityNormal_DisplayName")>
        Normal
        ''' <summary>low</summary>
        <Description("SendMail_PriorityLow_DisplayName")>
        Low
        ''' <summary>high</summary>
        <Description("SendMail_PriorityHigh_DisplayName")>
        High
    End Enum
#End Region 'Enums

End Class
