' Describes repeating job timers, limits their runs to weekday time windows, and turns due timers
' into job rows in a database table. QuateTorTimer keeps a run grid made of Starttime, Every and
' Repeat. GetNextTimer finds the next grid point, and NextTimer walks forward until a point falls
' inside one of the StartEnd windows in DayList. Each timer is stored as XML in the TIMER
' configuration section under its job name, and ReadXml and WriteXml convert between that text and
' the properties. TimerList.Tick reloads the timers through GetTimerList, keeps those meant for
' this machine, and inserts a job row for each one that is due in the given minute and whose job
' file exists, unless an open row from the timer is already queued.
Namespace JobTimer
    Public Class QuateTorTimer
        ''' <summary>
        ''' Never makes GetNextTimer return Date.MinValue unless Every is 0, and Tick skips such
        ''' timers. The other values choose the unit that Every counts.
        ''' </summary>
        Public Enum RepeatEnum
            Never = 0
            Daily = 1
            Hourly = 2
            Minutely = 3
        End Enum

        Private Const CRootNode As String = "QuateTorTimer"

        ''' <summary>
        ''' Set only by the three-argument constructor. It is the configuration key WriteNewTimer
        ''' writes under and the JOB_NAME of inserted rows.
        ''' </summary>
        Public ReadOnly Property JobName As String = String.Empty
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Properties keep their defaults when xml is empty or unreadable. A job-directory file
        ''' without a configured timer arrives here with empty xml, so its Repeat stays Never.
        ''' </summary>
        Public Sub New(jobName As String, xml As String, jobExists As Boolean)
            _JobName = jobName
            _JobExists = jobExists
            '
            If String.IsNullOrEmpty(xml) = False Then
                ReadXml(xml)
            End If
        End Sub
        Public Property Starttime As Date = Date.MinValue
        ''' <summary>
        ''' An Every of 0 makes GetNextTimer return Starttime whatever Repeat holds.
        ''' </summary>
        Public Property Every As Integer = 1
        Public Property Repeat As QuateTorTimer.RepeatEnum = QuateTorTimer.RepeatEnum.Never
        Public Property Parameter As String = String.Empty
        Public Property Machine As String = String.Empty
        ''' <summary>
        ''' An empty list means no window restriction: NextTimer returns the grid point unchanged
        ''' and IsTimeInTimeframe is True.
        ''' </summary>
        Public ReadOnly Property DayList As New List(Of StartEnd)
        ''' <summary>
        ''' True when a file named after the job with the .dpsjob extension exists in the job
        ''' directory. Tick queues rows only for such timers.
        ''' </summary>
        Public ReadOnly Property JobExists As Boolean = False


        ''' <summary>
        ''' Drops milliseconds and seconds, then checks whether the next run at or after that minute
        ''' is that minute itself. Example, with Starttime 08:00, Minutely, Every 15 and no windows:
        ''' 08:30:42 becomes 08:30, which is on the grid and returned unchanged, so it ticks. 08:31
        ''' yields 08:45, so it does not.
        ''' </summary>
        Public Function IsTimeTick(testTime As Date) As Boolean
            testTime = testTime.AddMilliseconds(-testTime.Millisecond)
            testTime = testTime.AddSeconds(-testTime.Second)
            Dim nextTime As Date = Me.NextTimer(testTime)
            Return nextTime.Equals(testTime)
        End Function

        ''' <summary>
        ''' A time counts as inside when no windows exist or when a window for its weekday covers
        ''' its time of day.
        ''' </summary>
        Public Function IsTimeInTimeframe(testTime As Date) As Boolean
            Return Me.DayList.Count = 0 Or Me.GetTimeframe(testTime) IsNot Nothing
        End Function

        ''' <summary>
        ''' Returns the first grid point at or after testTime that also falls inside a window, or
        ''' Date.MinValue when none is found. Example: Hourly, Every 1, Starttime 06:00, one Monday
        ''' window 09:00-10:00, and a test of Monday 07:30. The grid gives 08:00, which lies before
        ''' the window, so the candidate jumps to 09:00. That time is already on the grid and inside
        ''' the window, so it is returned.
        ''' </summary>
        Public Function NextTimer(testTime As Date) As Date
            Dim Result As Date = GetNextTimer(testTime)
            '
            If Me.DayList.Count = 0 Then
                Return Result
            End If
            '
            Do
                Dim nextFrame As StartEnd = Nothing
                '
                If GetTimeframe(Result, nextFrame) IsNot Nothing Then
                    Return Result
                ElseIf nextFrame IsNot Nothing Then
                    ' A window starts later the same day, so the search restarts at its start, on
                    ' the candidate's date with seconds at zero.
                    Result = New Date(Result.Year, Result.Month, Result.Day, nextFrame.StartTime.Hour, nextFrame.StartTime.Minute, 0)
                Else
                    ' No later window exists that day, so the search restarts at the following
                    ' midnight and the next pass examines the next weekday's windows.
                    Result = New Date(Result.Year, Result.Month, Result.Day, 0, 0, 0).AddDays(1)
                End If
                '
                Dim searchFrom As Date = Result
                ' Snaps the jump target forward onto the grid. The snapped point may lie past the
                ' window's end, and the next pass detects that.
                Result = GetNextTimer(Result)
                ' A result more than ten years past the current year, or one that does not move
                ' forward, stops the search. Otherwise a timer whose windows never match a run
                ' would loop forever.
                If Not Result.Equals(Date.MinValue) AndAlso Result >= searchFrom AndAlso (Result.Year - Now.Year <= 10) Then
                Else
                    Return Date.MinValue
                End If
            Loop
        End Function

        ''' <summary>
        ''' Finds the first point at or after test on the grid anchored at Starttime, with a period
        ''' of Every units. Milliseconds are dropped. When test already lies a whole number of
        ''' periods from Starttime, it is returned unchanged. Otherwise the time is cut to the
        ''' minute, its minute offset from Starttime is reduced modulo the period, and one full
        ''' period is added to the grid point just before it. Times before Starttime get grid points
        ''' as well.
        ''' </summary>
        Public Function GetNextTimer(test As Date) As Date
            ' An Every of 0 bypasses all repeat modes and yields Starttime itself, whatever test
            ' is.
            If Me.Every.Equals(0) Then
                Return Me.Starttime.AddMilliseconds(-Me.Starttime.Millisecond)
            End If
            '
            test = test.AddMilliseconds(-test.Millisecond)
            '
            Select Case Me.Repeat
                Case RepeatEnum.Never
                    Return Date.MinValue
                Case RepeatEnum.Minutely
                    ' Example: Starttime 08:00, Every 15, test 08:20. The offset leaves a
                    ' remainder of -5, not 0. The minute difference of 20 reduces to 5, so 08:20 -
                    ' 5 = 08:15, plus 15 gives 08:30. A test of 07:50 gives a difference of -10,
                    ' which PositiveMod turns into 5, so the result is 08:00.
                    If ((Me.Starttime.Subtract(test).TotalMinutes) Mod Me.Every).Equals(0) Then
                        Return test
                    Else
                        Dim myTime As Date = test.AddSeconds(-test.Second)
                        Dim dteDiff As Long = DateDiff(DateInterval.Minute, Me.Starttime, myTime)
                        Dim dteDivides As Double = PositiveMod(dteDiff, Me.Every)
                        '
                        Return myTime.AddMinutes(-dteDivides).AddMinutes(Me.Every)
                    End If
                Case RepeatEnum.Hourly
                    ' Hourly works in minutes with a period of Every * 60, so runs keep
                    ' Starttime's minute. Starttime 06:00, Every 2 and test 09:10 give a
                    ' difference of 190 and a remainder of 70, so 09:10 - 70 = 08:00, plus 120
                    ' gives 10:00.
                    If ((Me.Starttime.Subtract(test).TotalHours) Mod Me.Every).Equals(0) Then
                        Return test
                    Else
                        Dim myTime As Date = test.AddSeconds(-test.Second)
                        Dim dteDiff As Long = DateDiff(DateInterval.Minute, Me.Starttime, myTime)
                        Dim dteDivides As Long = PositiveMod(dteDiff, Me.Every * 60)
                        '
                        Return myTime.AddMinutes(-dteDivides).AddMinutes(Me.Every * 60)
                    End If
                Case RepeatEnum.Daily
                    ' Daily uses a period of Every * 1440 minutes, so runs keep Starttime's time
                    ' of day. Starttime Monday 06:30, Every 1 and test Tuesday 10:00 give 1650
                    ' minutes and a remainder of 210. That steps back to Tuesday 06:30 and forward
                    ' to Wednesday 06:30.
                    If ((Me.Starttime.Subtract(test).TotalDays) Mod Me.Every).Equals(0) Then
                        Return test
                    Else
                        Dim myTime As Date = test.AddSeconds(-test.Second)
                        Dim dteDiff As Long = DateDiff(DateInterval.Minute, Me.Starttime, myTime)
                        Dim dteDivides As Long = PositiveMod(dteDiff, Me.Every * 60 * 24)
                        '
                        Return myTime.AddMinutes(-dteDivides).AddMinutes(Me.Every * 60 * 24)
                    End If
            End Select
            ' Reached for a Repeat value that matches no case.
            Return Date.MinValue
        End Function

        ''' <summary>value Mod divisor, from 0 to divisor - 1 also for a negative value (a time before Starttime).</summary>
        Private Shared Function PositiveMod(value As Long, divisor As Long) As Long
            ' Example: PositiveMod(-10, 15) is ((-10) + 15) Mod 15 = 5, whereas plain -10 Mod 15
            ' gives -10.
            Return ((value Mod divisor) + divisor) Mod divisor
        End Function

        ''' <summary>
        ''' Returns the windows of one weekday ordered by StartTime, which GetTimeframe relies on to
        ''' find the earliest later window.
        ''' </summary>
        Private ReadOnly Property DayStartEndSorted(day As StartEnd.DayEnum) As List(Of StartEnd)
            Get
                If day >= 1 AndAlso day <= 7 Then
                    Return (From d As StartEnd In Me.DayList Where d.Weekday.Equals(day) Order By d.StartTime).ToList
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Private Function GetTimeframe(test As Date, Optional ByRef nextTimeFrame As StartEnd = Nothing) As StartEnd
            ' Times are compared as minutes since midnight, with seconds as a fraction. Only the
            ' time of day of StartTime and EndTime counts, and their date part is ignored.
            Dim currentMin As Double = (test.Hour * 60) + test.Minute + (test.Second / 60)
            ' With Monday as the first day, Weekday returns 1 for Monday through 7 for Sunday,
            ' which matches DayEnum.
            Dim day As Integer = Weekday(test, FirstDayOfWeek.Monday)
            Dim tfList As List(Of StartEnd) = Me.DayStartEndSorted(day)
            '
            nextTimeFrame = Nothing
            '
            If tfList.Count > 0 Then
                For Each tf In tfList
                    Dim tfStartMin As Double = (tf.StartTime.Hour * 60) + tf.StartTime.Minute + (tf.StartTime.Second / 60)
                    Dim tfEndMin As Double = (tf.EndTime.Hour * 60) + tf.EndTime.Minute + (tf.EndTime.Second / 60)
                    '
                    If currentMin >= tfStartMin AndAlso currentMin <= tfEndMin Then
                        ' Both ends are inclusive, so a window 08:00-12:00 contains 12:00 itself.
                        Return tf
                    ElseIf currentMin < tfStartMin AndAlso currentMin < tfEndMin Then
                        nextTimeFrame = tf
                        Return Nothing
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns False and changes nothing when the text is not XML or the root element is not
        ''' QuateTorTimer. Missing attributes keep their defaults.
        ''' </summary>
        Private Function ReadXml(xml As String) As Boolean
            Dim xmlDoc As New System.Xml.XmlDocument

            Try
                xmlDoc.LoadXml(xml)
            Catch ex As Exception
                Return False
            End Try
            '
            Dim listRootNode As System.Xml.XmlElement = Nothing
            '
            Try
                ' Selecting the root name on the document matches only a document element named
                ' QuateTorTimer.
                Dim listRootNodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes(CRootNode)
                If listRootNodes.Count > 0 Then
                    listRootNode = listRootNodes.Item(0)
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
            '
            Dim innerHtmlValue As String
            Dim xmlTimer As System.Xml.XmlElement = listRootNode.SelectSingleNode("Timer")
            '
            If xmlTimer IsNot Nothing Then
                innerHtmlValue = xmlTimer.GetAttribute("Starttime")
                Dim myCult As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                ' The date check runs with en-US as the thread culture, and the value is then
                ' converted with the invariant culture, the form WriteXml writes. The previous
                ' culture is restored right afterwards.
                System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsDate(innerHtmlValue) Then
                    Me.Starttime = Convert.ChangeType(innerHtmlValue, GetType(DateTime), System.Globalization.CultureInfo.InvariantCulture)
                End If
                System.Globalization.CultureInfo.CurrentCulture = myCult
                '
                innerHtmlValue = xmlTimer.GetAttribute("Every")
                If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsNumeric(innerHtmlValue) Then
                    Me.Every = CInt(innerHtmlValue)
                End If
                '
                innerHtmlValue = xmlTimer.GetAttribute("Repeat")
                If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsNumeric(innerHtmlValue) Then
                    ' The attribute holds the numeric enum value WriteXml writes, for example "2"
                    ' for Hourly.
                    Me.Repeat = CInt(System.Enum.Parse(GetType(RepeatEnum), innerHtmlValue))
                End If
                '
                innerHtmlValue = xmlTimer.GetAttribute("Parameter")
                If Not String.IsNullOrEmpty(innerHtmlValue) Then
                    Me.Parameter = innerHtmlValue
                End If
                '
                innerHtmlValue = xmlTimer.GetAttribute("Machine")
                If Not String.IsNullOrEmpty(innerHtmlValue) Then
                    Me.Machine = innerHtmlValue
                End If
            End If
            '
            Dim listTimeframes As System.Xml.XmlNode = listRootNode.SelectSingleNode("Timeframes")
            '
            If listTimeframes IsNot Nothing Then
                ' A Timeframes element replaces all existing windows, even when it holds no
                ' Timeframe children. Without that element, DayList stays as it was.
                Me.DayList.Clear()
                For Each xmlTimeframe As System.Xml.XmlElement In listTimeframes.SelectNodes("Timeframe")
                    ' Each Timeframe child adds a window. Missing or unreadable attributes leave
                    ' Weekday at 0 and the times at Date.MinValue, and a Weekday of 0 never
                    ' matches the day GetTimeframe looks up.
                    Dim newFrame As New StartEnd
                    innerHtmlValue = xmlTimeframe.GetAttribute("Weekday")
                    If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsNumeric(innerHtmlValue) Then
                        newFrame.Weekday = CInt(System.Enum.Parse(GetType(StartEnd.DayEnum), innerHtmlValue))
                    End If
                    '
                    innerHtmlValue = xmlTimeframe.GetAttribute("StartTime")
                    If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsDate(innerHtmlValue) Then
                        ' Assigning the string converts it with the current culture. When that
                        ' culture cannot read it, the branch below retries under en-US, which also
                        ' reads the invariant-culture form WriteXml produces. The setter then
                        ' drops the seconds.
                        newFrame.StartTime = innerHtmlValue
                    Else
                        Dim myCult As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                        System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                        If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsDate(innerHtmlValue) Then
                            newFrame.StartTime = innerHtmlValue
                        End If
                        System.Globalization.CultureInfo.CurrentCulture = myCult
                    End If
                    '
                    innerHtmlValue = xmlTimeframe.GetAttribute("EndTime")
                    If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsDate(innerHtmlValue) Then
                        newFrame.EndTime = innerHtmlValue
                    Else
                        Dim myCult As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                        System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                        If Not String.IsNullOrEmpty(innerHtmlValue) AndAlso IsDate(innerHtmlValue) Then
                            newFrame.EndTime = innerHtmlValue
                        End If
                        System.Globalization.CultureInfo.CurrentCulture = myCult
                    End If
                    '
                    Me.DayList.Add(newFrame)
                Next
            End If

            Return True
        End Function

        ''' <summary>
        ''' Always writes Timer, and also writes Timeframes when windows exist.
        ''' </summary>
        Public Function WriteXml() As String
            ' Produces text that ReadXml reads back: Repeat and Weekday as numbers, and dates in
            ' the invariant culture.
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim xmlDecl As System.Xml.XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            Dim xmlRootElement As System.Xml.XmlElement = xmlDoc.CreateElement(CRootNode)
            Dim newXmlChild As System.Xml.XmlElement
            Dim innerHtmlValue As String
            '
            xmlDoc.InsertBefore(xmlDecl, xmlDoc.DocumentElement)
            ' The declaration was inserted while DocumentElement was still Nothing, so it comes
            ' first and this root element follows it.
            xmlDoc.AppendChild(xmlRootElement)
            '
            Try
                newXmlChild = xmlDoc.CreateElement("Timer")
                newXmlChild.SetAttribute("Starttime", Me.Starttime.ToString(System.Globalization.CultureInfo.InvariantCulture))
                newXmlChild.SetAttribute("Every", Me.Every.ToString)
                newXmlChild.SetAttribute("Repeat", CInt(Me.Repeat).ToString)
                newXmlChild.SetAttribute("Parameter", Me.Parameter)
                newXmlChild.SetAttribute("Machine", Me.Machine)
                xmlRootElement.AppendChild(newXmlChild)
                If Me.DayList.Count > 0 Then
                    Dim timeframeChild As System.Xml.XmlElement = xmlDoc.CreateElement("Timeframes")
                    For Each myTf As StartEnd In Me.DayList
                        newXmlChild = xmlDoc.CreateElement("Timeframe")
                        newXmlChild.SetAttribute("Weekday", CInt(myTf.Weekday).ToString)
                        newXmlChild.SetAttribute("StartTime", myTf.StartTime.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        newXmlChild.SetAttribute("EndTime", myTf.EndTime.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        timeframeChild.AppendChild(newXmlChild)
                    Next
                    xmlRootElement.AppendChild(timeframeChild)
                End If
                '
                innerHtmlValue = xmlDoc.InnerXml
            Catch ex As Exception
                ' A failure while building returns Nothing rather than partial XML.
                innerHtmlValue = Nothing
            End Try

            Return innerHtmlValue
        End Function

    End Class

    ''' <summary>
    ''' Holds one weekday window. Both setters remove seconds but keep milliseconds, so an end of
    ''' 12:00:45 is stored as 12:00.
    ''' </summary>
    Public Class StartEnd
        Public Enum DayEnum
            Mo = 1
            Tu = 2
            We = 3
            Th = 4
            Fr = 5
            Sa = 6
            So = 7
        End Enum
        Public Property Weekday As StartEnd.DayEnum
        '
        Private _startTime As Date
        Public Property StartTime As Date
            Get
                Return Me._startTime
            End Get
            Set(value As Date)
                Me._startTime = value.AddSeconds(-value.Second)
            End Set
        End Property
        '
        Private _endTime As Date
        Public Property EndTime As Date
            Get
                Return Me._endTime
            End Get
            Set(value As Date)
                Me._endTime = value.AddSeconds(-value.Second)
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(weekday As DayEnum, startTime As Date, endTime As Date)
            Me.Weekday = weekday
            Me.StartTime = startTime
            Me.EndTime = endTime
        End Sub
    End Class

    ''' <summary>
    ''' Reads the timers from the database's configuration and the job directory, and queues due
    ''' jobs on behalf of one machine name.
    ''' </summary>
    Public Class TimerList
        Private ReadOnly _database As QuateTorDatabase
        Private ReadOnly _machine As String

        Public Sub New(database As QuateTorDatabase, machine As String)
            MyBase.New()
            '
            Me._database = database
            Me._machine = machine
        End Sub

        Public Sub Tick(testTime As Date)
            ' Cutting to the minute matches the minute steps of IsTimeTick and the hours:minutes
            ' text stored in the row.
            Dim myTime As New Date(testTime.Year, testTime.Month, testTime.Day, testTime.Hour, testTime.Minute, 0)
            ' A timer with an empty Machine runs on every machine, and the comparison with this
            ' machine ignores case. Never timers are dropped here. The list is rebuilt from
            ' configuration and the job directory on each call.
            Dim myList As List(Of QuateTorTimer) = (From tm In Me.GetTimerList Where (tm.Machine.Equals(Me._machine, StringComparison.OrdinalIgnoreCase) OrElse String.IsNullOrEmpty(tm.Machine)) AndAlso Not tm.Repeat = QuateTorTimer.RepeatEnum.Never).ToList
            '
            If myList.Count > 0 Then
                ' No connection is opened when no timer remains, and a failed open skips this tick
                ' without notice.
                Using cnn As SqlClient.SqlConnection = Me._database.GetNewConnection
                    Try
                        cnn.Open()
                    Catch ex As Exception
                        Return
                    End Try

                    Try
                        ' An exception from any command ends the loop, so later timers wait for
                        ' the next tick. Finally closes the connection either way.
                        For Each myTm As QuateTorTimer In myList
                            Dim exists As Boolean = myTm.JobExists
                            Dim tick As Boolean = myTm.IsTimeTick(myTime)
                            Dim strSQL As String
                            '
                            If exists AndAlso tick Then
                                ' Counts still-open rows (state 0) that the timer user created for
                                ' the same job, machine and parameter, so a run is not queued
                                ' again while an earlier one is pending. The parameter acts as a
                                ' LIKE pattern, so % and _ in it work as wildcards. With an empty
                                ' Machine, ISNULL also counts rows whose machine is NULL.
                                strSQL = String.Empty
                                strSQL &= "   SELECT COUNT(*) FROM JOBLIST"
                                strSQL &= "   WHERE JOB_NAME=@jobName"
                                strSQL &= "     AND JOB_STATE=0"
                                strSQL &= "     AND JOB_FROMUSER='QuateTorServerTimer'"
                                strSQL &= "     AND ISNULL(JOB_FROMMACHINE,'')=@machine"
                                strSQL &= "     AND JOB_PARAMETER LIKE @parameter"
                                Dim cmdQuateTor As New SqlClient.SqlCommand(strSQL, cnn)
                                cmdQuateTor.Parameters.AddWithValue("@jobName", myTm.JobName)
                                cmdQuateTor.Parameters.AddWithValue("@machine", myTm.Machine)
                                cmdQuateTor.Parameters.AddWithValue("@parameter", myTm.Parameter)

                                If Convert.ToInt32(cmdQuateTor.ExecuteScalar) = 0 Then
                                    strSQL = String.Empty
                                    strSQL &= "INSERT INTO JOBLIST "
                                    strSQL &= "(JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_GETDATE, JOB_GETTIME, JOB_FROMUSER, JOB_FROMMACHINE, JOB_STATE, JOB_PRIORITY) "
                                    strSQL &= " VALUES "
                                    strSQL &= "(N'CUST', @jobName, @parameter, @getDate, @getTime, N'QuateTorServerTimer', @machine, 0, 999)"
                                    cmdQuateTor = New SqlClient.SqlCommand(strSQL, cnn)
                                    cmdQuateTor.Parameters.AddWithValue("@jobName", myTm.JobName)
                                    cmdQuateTor.Parameters.AddWithValue("@parameter", myTm.Parameter)
                                    ' Date and time are stored as text: day.month.year with dots,
                                    ' and 24-hour hours:minutes.
                                    cmdQuateTor.Parameters.AddWithValue("@getDate", Format(myTime.ToString("dd.MM.yyyy"), ""))
                                    cmdQuateTor.Parameters.AddWithValue("@getTime", Format(myTime.ToString("HH:mm"), ""))
                                    cmdQuateTor.Parameters.AddWithValue("@machine", myTm.Machine)
                                    'DONE: Auftrag wurde mit Timer angelegt
                                    cmdQuateTor.ExecuteNonQuery()
                                Else
                                    'NOTE: Auftrag bereits vorhanden
                                End If
                            Else
                                'NOTE: nothing to do
                            End If
                        Next
                    Catch
                    Finally
                        Try
                            cnn.Close()
                        Catch ex As Exception
                        End Try
                    End Try
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Keys of the TIMER section are job names, and values hold their XML. With
        ''' allJobsInJobDirectory, every file in the job directory, whatever its extension, adds its
        ''' name without extension with empty XML, unless a key already matches ignoring case.
        ''' </summary>
        Public Function GetTimerList(Optional allJobsInJobDirectory As Boolean = True, Optional db As QuateTorDatabase = Nothing) As List(Of QuateTorTimer)
            Dim myResult As New List(Of QuateTorTimer)
            '
            If db Is Nothing Then
                db = Me._database
            End If
            Dim myConfig As Dictionary(Of String, String) = db.GetConfigList("TIMER")
            Dim strJobDirectory As String = ""
            '
            db.GetConfigValue("JOBPATH", "GLOBAL", strJobDirectory, "")
            ' An empty or whitespace JOBPATH falls back to the application's startup folder.
            If String.IsNullOrWhiteSpace(strJobDirectory) Then
                strJobDirectory = System.Windows.Forms.Application.StartupPath
            End If
            If allJobsInJobDirectory Then
                If System.IO.Directory.Exists(strJobDirectory) Then
                    'DONE: Dateinamen für Auftragsdatenbank ermitteln
                    Dim strFiles() As String = System.IO.Directory.GetFiles(strJobDirectory)

                    For Each strFile As String In strFiles
                        Dim jobName As String = System.IO.Path.GetFileNameWithoutExtension(strFile)
                        If Not myConfig.Keys.Contains(jobName, StringComparer.OrdinalIgnoreCase) Then
                            myConfig.Add(jobName, "")
                        End If
                    Next
                End If
            End If
            '
            For Each myConf As KeyValuePair(Of String, String) In myConfig
                ' Only a .dpsjob file counts, so a timer that came from a file with another
                ' extension gets JobExists False unless a .dpsjob of that name also exists.
                Dim jobExists As Boolean = System.IO.File.Exists(System.IO.Path.Combine(strJobDirectory, $"{myConf.Key}.dpsjob"))
                Dim newTimer As New QuateTorTimer(myConf.Key, myConf.Value, jobExists)
                myResult.Add(newTimer)
            Next
            '
            Return myResult
        End Function

        ''' <summary>
        ''' Stores the serialized timer under its JobName, the key GetTimerList reads back.
        ''' </summary>
        Public Sub WriteNewTimer(myQuateTorTimer As QuateTorTimer)
            Me._database.SetConfigValue("TIMER", myQuateTorTimer.JobName, myQuateTorTimer.WriteXml.ToString)
        End Sub

        ''' <summary>
        ''' Removes only the configuration entry. A file of that name in the job directory still
        ''' yields a timer with defaults, and so Repeat Never, from GetTimerList.
        ''' </summary>
        Public Sub DeleteTimer(strJobName As String)
            Me._database.DeleteConfig("TIMER", strJobName)
        End Sub

    End Class

End Namespace
