' Hosts a viewer control loaded from interop assemblies next to a COM server found in the
' registry. It shows a shell thumbnail of File first and loads the full document only when the
' preview button is clicked. Host_Loaded creates the WinForms host child, whose ControlLoaded
' event hands the COM control to OnControlLoaded, which wires its load events by reflection and
' sets CtrlLoaded. Changes to File or CtrlLoaded open the preview once both are ready. MsgShow,
' PreviewShow and EdrawingsShow switch between the message, preview and viewer panels, and each
' re-posts itself to the UI thread when called from another thread.
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports Telerik.Windows.Controls
Imports System.Windows.Forms.Integration
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Drawing.Imaging

Namespace Controls
    Partial Public Class eDrawingsHostControl
        ''' <summary>
        ''' _ctrl is the late-bound viewer received in OnControlLoaded; _ctrlMarkup is created from
        ''' it after the first OpenDoc that doesn't throw and is kept for later documents.
        ''' </summary>
        Dim _ctrl, _ctrlMarkup As Object
        Dim _eDrawingsAss As Reflection.Assembly = Nothing
        Dim _eDrawingsMarktupAss As Reflection.Assembly = Nothing
        ''' <summary>
        ''' Created once in Host_Loaded and reused when Loaded fires again, so its ControlLoaded
        ''' handler is attached only once.
        ''' </summary>
        Dim _eDrawingsCtrl As eDrawingHost = Nothing
        Dim _loadedChangedByControl As Integer = 0

        ''' <summary>
        ''' Each change reopens the preview, but only after the viewer control has reported itself
        ''' loaded.
        ''' </summary>
        Public Shared ReadOnly FileProperty As DependencyProperty = DependencyProperty.Register("File", GetType(String), GetType(eDrawingsHostControl), New FrameworkPropertyMetadata With {
            .BindsTwoWayByDefault = True,
            .PropertyChangedCallback = AddressOf FilePropertyChanged})

        Public Property File As String
            Get
                Return GetValue(FileProperty)
            End Get
            Set(ByVal value As String)
                SetValue(FileProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Changes made before the viewer is ready are skipped here; CtrlLoadedPropertyChanged and
        ''' OnControlLoaded open the current File once it is.
        ''' </summary>
        Private Shared Sub FilePropertyChanged(d As DependencyObject,
                                               e As DependencyPropertyChangedEventArgs)
            Dim host As eDrawingsHostControl = d
            If host.CtrlLoaded Then
                host.OpenDokument(host.File)
            End If
        End Sub

        Public Sub New()
            InitializeComponent()

            ' The default value of an InprocServer32 key is the path of the registered COM server
            ' DLL. The interop assemblies are loaded from that same folder. The lookup yields
            ' Nothing when the key is absent.
            Dim edrawingPath As String = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\CLSID\{22945A69-1191-4DCF-9E6F-409BDE94D101}\InprocServer32", "", Nothing)
            If Not String.IsNullOrEmpty(edrawingPath) Then
                _eDrawingsAss = Reflection.Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(edrawingPath), "eDrawings.Interop.EModelViewControl.dll"))
                _eDrawingsMarktupAss = Reflection.Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(edrawingPath), "eDrawings.Interop.EModelMarkupControl.dll"))
            End If
            ' The message names the process bitness, which decides which registry view the lookup
            ' above reads.
            If _eDrawingsAss Is Nothing Then
                MsgShow(String.Format("Kein eDrawings gefunden {0}",
                                      If(Environment.Is64BitProcess,
                                         "(64bit)",
                                         "(32bit)")))
            End If
        End Sub

        Private Shared ReadOnly CtrlLoadedProperty As DependencyProperty = DependencyProperty.Register("CtrlLoaded", GetType(Boolean), GetType(eDrawingsHostControl), New FrameworkPropertyMetadata With {
            .BindsTwoWayByDefault = True,
            .PropertyChangedCallback = AddressOf CtrlLoadedPropertyChanged})

        Private Property CtrlLoaded As Boolean
            Get
                Return GetValue(CtrlLoadedProperty)
            End Get
            Set(ByVal value As Boolean)
                SetValue(CtrlLoadedProperty, value)
            End Set
        End Property

        Private Shared Sub CtrlLoadedPropertyChanged(d As DependencyObject,
                                               e As DependencyPropertyChangedEventArgs)
            Dim host As eDrawingsHostControl = d
            If host.CtrlLoaded Then
                If Not String.IsNullOrEmpty(host.File) Then
                    host.OpenDokument(host.File)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Host gets the same instance as its child on every Loaded, so re-entering the visual tree
        ''' re-attaches it.
        ''' </summary>
        Private Sub Host_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
            If _eDrawingsCtrl Is Nothing Then
                _eDrawingsCtrl = New eDrawingHost
                AddHandler _eDrawingsCtrl.ControlLoaded, AddressOf OnControlLoaded
            End If
            Host.Child = _eDrawingsCtrl
        End Sub

        ''' <summary>
        ''' This may run again with a new control instance. Handlers on the previous control are
        ''' removed first, so a replaced control can no longer call back into this host.
        ''' </summary>
        Private Sub OnControlLoaded(ctrl As Object)
            If ctrl Is Nothing Then
                MsgShow("ERROR: Control is nothing")
                Exit Sub
            End If
            Dim t As Type = _eDrawingsAss.GetType("eDrawings.Interop.EModelViewControl._IEModelViewControlEvents_Event")
            If _ctrl IsNot Nothing Then
                RemoveHandlerForType(_ctrl, t, "OnFinishedLoadingDocument", "OnFinishedLoadingDocument")
                RemoveHandlerForType(_ctrl, t, "OnFailedLoadingDocument", "OnFailedLoadingDocument")
            End If
            _ctrl = ctrl
            AddHandlerForType(ctrl, t, "OnFinishedLoadingDocument", "OnFinishedLoadingDocument")
            AddHandlerForType(ctrl, t, "OnFailedLoadingDocument", "OnFailedLoadingDocument")
            ' -1 is the COM boolean true value these late-bound properties take.
            _ctrl.AlwaysShowWarningWatermark = -1
            _ctrl.FullUI = -1

            Dim t1 As Integer = _ctrl.FullUI
            ' When this flips from False, its change callback already opens File. When it was
            ' already True, only the call below does.
            CtrlLoaded = True

            If Not String.IsNullOrEmpty(File) Then
                OpenDokument(File)
            End If
        End Sub

        ''' <summary>
        ''' Builds only the thumbnail preview; ImageClick loads the full document later. An empty
        ''' path clears and hides every panel.
        ''' </summary>
        Private Sub OpenDokument(file As String)
            Host.Visibility = Visibility.Collapsed

            If String.IsNullOrEmpty(file) Then
                ImagePreview.Source = Nothing
                ImagePreview.Visibility = Visibility.Collapsed
                ButtonEdrawings.Visibility = Visibility.Collapsed
                TextBlockMsg.Visibility = Visibility.Collapsed
                Host.Visibility = Visibility.Collapsed
                Exit Sub
            End If

            ' The bitmap is written to memory and decoded with OnLoad caching, so the BitmapImage
            ' holds its pixels after EndInit. That lets the stream and the shell image be disposed
            ' when these blocks end.
            Using str As New MemoryStream()
                Using tmpImg As System.Drawing.Image = GetPreviewPicture(file)
                    If tmpImg IsNot Nothing Then
                        tmpImg.Save(str, ImageFormat.Bmp)

                        Dim bitmapImage As New System.Windows.Media.Imaging.BitmapImage()
                        bitmapImage.BeginInit()

                        bitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
                        bitmapImage.StreamSource = str
                        bitmapImage.EndInit()

                        ImagePreview.Source = bitmapImage
                    Else
                        ImagePreview.Source = Nothing
                    End If
                End Using
            End Using

            PreviewShow()
        End Sub

        ''' <summary>
        ''' If File differs from the document the viewer holds, this shows a busy message, closes
        ''' the old document and opens the new one; OnFinishedLoadingDocument then reveals the
        ''' viewer. If they match, the viewer is shown at once.
        ''' </summary>
        Private Sub ImageClick(sender As Object, e As RoutedEventArgs)
            If Not CtrlLoaded Then
                Exit Sub
            End If

            Dim actDokument As String = _ctrl.FileName
            Dim filterValue As String = File
            If Not actDokument.Equals(filterValue) Then
                ' The busy form of MsgShow also collapses Host until the load event or an error
                ' message replaces it.
                MsgShow(String.Format(My.Resources.Language.eDrawingsHostControl_Msg_Loading, File), True)

                If Not String.IsNullOrEmpty(actDokument) Then
                    _ctrl.CloseActiveDoc("")
                End If
            End If
            If Not String.IsNullOrEmpty(filterValue) AndAlso
                        Not actDokument.Equals(filterValue) Then
                If System.IO.File.Exists(filterValue) Then
                    Try
                        _ctrl.OpenDoc(filterValue,
                                               False, False, True, "")
                        If _ctrlMarkup Is Nothing Then
                            _ctrlMarkup = _ctrl.CoCreateInstance("EModelViewMarkup.EModelMarkupControl")
                        End If
                    Catch ex As Exception
                        MsgShow(String.Format("ERROR: {0}", ex.Message))
                    End Try
                Else
                    MsgShow(String.Format("File '{0}' not found.", filterValue))
                    Exit Sub
                End If
            Else
                EdrawingsShow()
            End If
        End Sub

        ''' <summary>
        ''' Asks the Windows shell for the extra-large thumbnail. Any failure, such as a missing
        ''' file or no thumbnail handler, yields Nothing instead of an exception.
        ''' </summary>
        Private Function GetPreviewPicture(file As String) As System.Drawing.Image
            Dim bmp As System.Drawing.Image = Nothing
            Try
                Dim shFile As Microsoft.WindowsAPICodePack.Shell.ShellFile = ShellFile.FromFilePath(file)
                bmp = shFile.Thumbnail.ExtraLargeBitmap
                Return bmp
            Catch ex As Exception
            End Try
            Return bmp
        End Function

        ''' <summary>
        ''' Attaches a private instance method of this class to an event of the late-bound control.
        ''' The method named procname is wrapped in a delegate of the event's handler type and
        ''' passed to the event's add accessor. Its signature must match that delegate type, or
        ''' CreateDelegate throws.
        ''' </summary>
        Private Sub AddHandlerForType(ctrl As Object, t As Type, eventname As String, procname As String)
            Dim mi As System.Reflection.EventInfo = t.GetEvent(eventname)
            Dim htype As Type = mi.EventHandlerType
            Dim handler As System.Reflection.MethodInfo = GetType(eDrawingsHostControl).GetMethod(procname, System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Dim d As [Delegate] = [Delegate].CreateDelegate(htype, Me, handler)
            Dim [addHandler] As System.Reflection.MethodInfo = mi.GetAddMethod()
            Dim args(0) As Object
            args(0) = d
            [addHandler].Invoke(ctrl, args)
        End Sub

        ''' <summary>
        ''' Builds a delegate with the same target and method as AddHandlerForType did, so the
        ''' remove accessor treats it as equal and detaches the one added earlier.
        ''' </summary>
        Private Sub RemoveHandlerForType(ctrl As Object, t As Type, eventname As String, procname As String)
            Dim mi As System.Reflection.EventInfo = t.GetEvent(eventname)
            Dim htype As Type = mi.EventHandlerType
            Dim handler As System.Reflection.MethodInfo = GetType(eDrawingsHostControl).GetMethod(procname, System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Dim d As [Delegate] = [Delegate].CreateDelegate(htype, Me, handler)
            Dim [removeHandler] As System.Reflection.MethodInfo = mi.GetRemoveMethod()
            Dim args(0) As Object
            args(0) = d
            [removeHandler].Invoke(ctrl, args)
        End Sub

        ''' <summary>
        ''' Shows the viewer's error text in place of the busy message.
        ''' </summary>
        Private Sub OnFailedLoadingDocument(ByVal fileName As String, ByVal errorCode As Integer, ByVal errorString As String)
            MsgShow(String.Format("{0}", errorString))
        End Sub

        Private Sub OnFinishedLoadingDocument(ByVal fileName As String)
            If _ctrlMarkup IsNot Nothing Then
                ' Sets the markup control's ViewOperator to 11 after each finished load, once that
                ' control exists.
                _ctrlMarkup.ViewOperator = 11
            End If
            EdrawingsShow()
        End Sub

        ''' <summary>
        ''' Shows msg either in the busy indicator or in the text block, hiding the viewer either
        ''' way. The busy form leaves the preview image as it is, while the text form hides it too.
        ''' Calls from other threads are queued to the dispatcher with the same arguments, so the UI
        ''' elements are touched only on their own thread.
        ''' </summary>
        Private Sub MsgShow(msg As String,
                            Optional busyIndicatorShow As Boolean = False)
            If TextBlockMsg.Dispatcher.Thread.Equals(Thread.CurrentThread) Then
                Host.Visibility = Visibility.Collapsed

                If busyIndicatorShow Then
                    ButtonEdrawings.Visibility = Visibility.Collapsed
                    TextBlockMsg.Visibility = Visibility.Collapsed
                    BusyIndicator.Visibility = Visibility.Visible
                    BusyIndicator.IsBusy = True
                    BusyIndicator.BusyContent = msg
                Else
                    ImagePreview.Visibility = Visibility.Collapsed
                    ButtonEdrawings.Visibility = Visibility.Collapsed
                    BusyIndicator.Visibility = Visibility.Collapsed
                    BusyIndicator.IsBusy = False
                    TextBlockMsg.Visibility = Visibility.Visible
                    TextBlockMsg.Text = msg
                End If
            Else
                Dispatcher.BeginInvoke(Sub()
                                           MsgShow(msg, busyIndicatorShow)
                                       End Sub)
            End If
        End Sub

        Private Sub EdrawingsShow()
            If TextBlockMsg.Dispatcher.Thread.Equals(Thread.CurrentThread) Then
                TextBlockMsg.Visibility = Visibility.Collapsed
                BusyIndicator.Visibility = Visibility.Collapsed
                BusyIndicator.IsBusy = False
                ImagePreview.Visibility = Visibility.Collapsed
                ButtonEdrawings.Visibility = Visibility.Collapsed
                Host.Visibility = Visibility.Visible
            Else
                Dispatcher.BeginInvoke(Sub()
                                           EdrawingsShow()
                                       End Sub)
            End If
        End Sub

        Private Sub PreviewShow()
            If TextBlockMsg.Dispatcher.Thread.Equals(Thread.CurrentThread) Then
                TextBlockMsg.Visibility = Visibility.Collapsed
                BusyIndicator.Visibility = Visibility.Collapsed
                BusyIndicator.IsBusy = False
                Host.Visibility = Visibility.Collapsed
                ImagePreview.Visibility = Visibility.Visible
                ButtonEdrawings.Visibility = Visibility.Visible
            Else
                Dispatcher.BeginInvoke(Sub()
                                           PreviewShow()
                                       End Sub)
            End If
        End Sub

    End Class
End Namespace
