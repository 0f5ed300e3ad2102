' Prepares icon image files on disk for the jobs task pane. The constructor takes a Jobs
' collection and keeps its message service, then runs Initialize. Initialize copies six embedded
' main icons into a temp folder and gives each distinct job icon path an index, with index 0
' reserved for the built-in Settings icon. It writes that index back onto each JobItem, then draws
' one horizontal PNG strip per pixel size from 20 to 128, placing the icons left to right in index
' order. The public properties only return the resulting file paths, and an empty string marks a
' step that failed.
Imports System.IO
Imports System.Reflection
Imports SOLROTIA.FrameWork.MVVM.IOService

Namespace Icons
  ''' <summary>
  ''' Each instance does all of its work in the constructor, so creating a new one rereads every
  ''' icon and overwrites the files in TempDirectory.
  ''' </summary>
  Public NotInheritable Class IconFactory
#Region "Fields"
    ''' <summary>
    ''' Paths of the strip PNGs built by CreateBitmapFromList, one per size. A path is empty if that
    ''' strip failed, and Nothing if Initialize stopped before the strips were built.
    ''' </summary>
    Private _20PxList As String
    Private _32PxList As String
    Private _40PxList As String
    Private _64PxList As String
    Private _96PxList As String
    Private _128PxList As String

    ''' <summary>
    ''' Paths of the main icons that GetMainIcon copies from embedded resources into TempDirectory.
    ''' </summary>
    Private _20PxMain As String
    Private _32PxMain As String
    Private _40PxMain As String
    Private _64PxMain As String
    Private _96PxMain As String
    Private _128PxMain As String
#End Region

#Region "Main Icons as File Path"
    Public ReadOnly Property MainIcon20Px As String
      Get
        Return _20PxMain
      End Get
    End Property

    Public ReadOnly Property MainIcon32Px As String
      Get
        Return _32PxMain
      End Get
    End Property

    Public ReadOnly Property MainIcon40Px As String
      Get
        Return _40PxMain
      End Get
    End Property

    Public ReadOnly Property MainIcon64Px As String
      Get
        Return _64PxMain
      End Get
    End Property

    Public ReadOnly Property MainIcon96Px As String
      Get
        Return _96PxMain
      End Get
    End Property

    Public ReadOnly Property MainIcon128Px As String
      Get
        Return _128PxMain
      End Get
    End Property
#End Region

#Region "List Icons"
    Public ReadOnly Property Px20IconList As String
      Get
        Return _20PxList
      End Get
    End Property

    Public ReadOnly Property Px32IconList As String
      Get
        Return _32PxList
      End Get
    End Property

    Public ReadOnly Property Px40IconList As String
      Get
        Return _40PxList
      End Get
    End Property

    Public ReadOnly Property Px64IconList As String
      Get
        Return _64PxList
      End Get
    End Property

    Public ReadOnly Property Px96IconList As String
      Get
        Return _96PxList
      End Get
    End Property

    Public ReadOnly Property Px128IconList As String
      Get
        Return _128PxList
      End Get
    End Property
#End Region

#Region "MessageService"
    Private ReadOnly _messageService As IMessageService
#End Region

#Region "Directories"
    ''' <summary>
    ''' The per-user icons folder, used only to recognise the size subfolders in
    ''' CreateBitmapFromList.
    ''' </summary>
    Private ReadOnly Property AppDataDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "GalsaLix", "JobWorks", "Icons")
    ''' <summary>
    ''' Holds both the extracted main icons and the generated strips.
    ''' </summary>
    Private ReadOnly Property TempDirectory As String = Path.Combine(Path.GetTempPath, "GalsaLix", "JobWorks")

    ''' <summary>
    ''' Computed on every read from the active settings path, so it follows any change to that
    ''' setting.
    ''' </summary>
    Public Shared ReadOnly Property IconsDirectory As String
      Get
        Return Path.Combine(AppSettings.MainSettings.ActiveSettingsPath, "Icons")
      End Get
    End Property
#End Region

#Region "Assembly"
    ''' <summary>
    ''' The assembly that contains IconFactory; all manifest resources are read from it. The
    ''' constructor sets it through the backing field.
    ''' </summary>
    Private ReadOnly Property Assembly As Assembly
#End Region

#Region "Private Properties"
    ''' <summary>
    ''' Maps each icon path, exactly as written in JobItem.Icon, to its slot in the strips. Keys
    ''' ignore case, so paths that differ only in case share one slot.
    ''' </summary>
    Private ReadOnly Property IconIndexList As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The message service and the assembly must be set before Initialize runs, because error
    ''' reporting and resource loading use them.
    ''' </summary>
    Public Sub New(ByVal jobs As Jobs.Jobs)
      'MessageService
      _messageService = jobs.MessageService
      'Get Assembly
      _Assembly = Assembly.GetAssembly(GetType(IconFactory))

      Initialize(jobs)
    End Sub
#End Region

#Region "Private Methods"
    Private Sub Initialize(ByVal jobs As Jobs.Jobs)
      IconIndexList.Clear()

      'Create Temp Directory
      If Not Directory.Exists(TempDirectory) Then
        Try
          Directory.CreateDirectory(TempDirectory)
        Catch ex As Exception
          _messageService?.SendMessage(ex.Message, My.Resources.Language.IconFactory_ErrorCreatingTempDirCaption, MessageReaction.OK, MessageType.Error)
          Exit Sub
        End Try
      End If

      'Create Main Icons
      _20PxMain = GetMainIcon("QuateTorIcon_20x.png")
      _32PxMain = GetMainIcon("QuateTorIcon_32x.png")
      _40PxMain = GetMainIcon("QuateTorIcon_40x.png")
      _64PxMain = GetMainIcon("QuateTorIcon_64x.png")
      _96PxMain = GetMainIcon("QuateTorIcon_96x.png")
      _128PxMain = GetMainIcon("QuateTorIcon_128x.png")

      If Not Directory.Exists(IconsDirectory) Then
        Directory.CreateDirectory(IconsDirectory)
      End If

      'Collect all Icon A TaskPaneItem has the Default "Settings" Icon and all Tasks with a custom icon
      Dim intIconIndex As Integer = 0
      ' Settings always takes index 0, so its image is first in every strip, and job icons start
      ' at 1.
      IconIndexList.Add("Settings", intIconIndex)      'Add Settings
      intIconIndex += 1 'increase index

      ' For example, jobs with icons A, B, A and an empty one give A=1 and B=2. The third job also
      ' gets 1, and the empty job is skipped, so its IconIndex is left as it was.
      For Each TaskPaneItem As Jobs.JobItem In jobs
        'We are not treating TaskPane Categories, because they can´t have images
        If String.IsNullOrEmpty(TaskPaneItem.Icon) Then Continue For


        'Add next icon
        If Not IconIndexList.ContainsKey(TaskPaneItem.Icon) = True Then
          IconIndexList.Add(TaskPaneItem.Icon, intIconIndex)
          intIconIndex += 1 'increase index
        End If

        'Set Icon Index to the TaskpaneItem
        TaskPaneItem.IconIndex = IconIndexList.Item(TaskPaneItem.Icon)
      Next

      'Create Icon Lists
      _20PxList = CreateBitmapFromList(IconIndexList, 20)
      _32PxList = CreateBitmapFromList(IconIndexList, 32)
      _40PxList = CreateBitmapFromList(IconIndexList, 40)
      _64PxList = CreateBitmapFromList(IconIndexList, 64)
      _96PxList = CreateBitmapFromList(IconIndexList, 96)
      _128PxList = CreateBitmapFromList(IconIndexList, 128)
    End Sub

    ''' <summary>
    ''' Builds the resource name as "QuateTor.JobWorks." plus the file name and rewrites the file in
    ''' TempDirectory. The path is returned whether or not a bitmap was found; only an exception
    ''' gives an empty string.
    ''' </summary>
    Private Function GetMainIcon(ByVal iconName As String) As String
      Try
        'Get Location in TempDir
        Dim strIconLocation = Path.Combine(TempDirectory, iconName)

        'Get Default Icon from Assembly and write to Temp Dir
        Using bmp = GetBitmapFromResources($"QuateTor.JobWorks.{iconName}")
          'Delete old
          If File.Exists(strIconLocation) Then File.Delete(strIconLocation)
          'Save Icon to Temp Dir
          bmp?.Save(strIconLocation)
        End Using

        Return strIconLocation
      Catch ex As Exception
        Return ""
      End Try
    End Function


    ''' <summary>
    ''' Every exception is swallowed, so a missing resource or an unreadable stream makes this
    ''' return Nothing.
    ''' </summary>
    Private Function GetBitmapFromResources(ByVal resourceName As String) As Bitmap
      Dim bmp As Bitmap = Nothing
      Try
        Using stream = Assembly.GetManifestResourceStream(resourceName)
          bmp = New Bitmap(stream)
        End Using
      Catch
      End Try
      Return bmp
    End Function

    Private Function CreateBitmapFromList(ByVal lstIconIndex As Dictionary(Of String, Integer),
                                          ByVal resolution As Integer) As String
      ' For example, resolution 32 writes "32pxIcons.png" into TempDirectory and returns that
      ' path.
      Dim _ReturnValue = Path.Combine(TempDirectory, $"{resolution.ToString}pxIcons.png")
      'Get All Icons Directories
      Dim lstNeededDirs As New List(Of String)
      ' Collects the twelve size subfolders under IconsDirectory and AppDataDirectory. An icon
      ' stored in one of these folders may be swapped for its sibling at the requested size.
      For Each strDir In {"20", "32", "40", "64", "96", "128"}
        lstNeededDirs.Add(Path.Combine(IconsDirectory, strDir))
        lstNeededDirs.Add(Path.Combine(AppDataDirectory, strDir))
      Next

      Dim lstBitmaps As New List(Of Bitmap)
      Dim bmpSingleIcon As Bitmap = Nothing
      Dim bmpIcon As Bitmap = Nothing

      Try
        'Get Bitmaps and join them together
        'Get Width and Height
        Dim intWidth As Integer = 0
        ' A strip is a single row, so its height is the requested size, while its width grows with
        ' each icon added.
        Dim intHeight As Integer = resolution

        For Each strIcon In lstIconIndex.Keys
          'Get Bitmap from Stream, save in list...
          Dim bmp As Bitmap = Nothing

          'The Default icon is already in _resources, but with different resolutions.
          If strIcon = "Settings" Then
            ' The Settings image comes ready-made for each size and is used as loaded, without
            ' resizing.
            bmp = GetBitmapFromResources($"QuateTor.JobWorks.Settings_{resolution.ToString}x.png")
          Else
            'Load icon from File
            'Validate Full Path
            If Not Path.IsPathRooted(strIcon) Then
              ' Relative icon paths are resolved against the active settings path, and rooted
              ' paths are normalised, before the file is checked.
              strIcon = Path.Combine(AppSettings.MainSettings.ActiveSettingsPath, strIcon)
            Else
              strIcon = Path.GetFullPath(strIcon)
            End If

            'Check if Icon File exists
            If Not File.Exists(strIcon) Then
              'No Icon was found, take a placeholder
              bmp = New Bitmap(resolution, intHeight)
            Else
              'Create Bitmap from File
              'Check for SVG First
              If Path.GetExtension(strIcon).Equals(".svg", StringComparison.OrdinalIgnoreCase) Then
                Try
                  ' SVG files are rendered straight at the target size; if rendering fails, a
                  ' blank square takes the slot instead.
                  bmp = GetBitmapInSize(Svg.SvgDocument.Open(strIcon), resolution, resolution)
                Catch
                  bmp = New Bitmap(resolution, intHeight)
                End Try
              Else
                'First get the correct Resolution Icon.
                'If Path is in one of the Icon resolution folders than get one in the correct resolution.
                If lstNeededDirs.Contains(Path.GetDirectoryName(strIcon), StringComparer.OrdinalIgnoreCase) Then
                  'Try to get Image with correct Resolution
                  Dim strName As String = Path.GetFileNameWithoutExtension(strIcon)
                  ' Only a name containing an underscore is looked up. For example, Icons\32\gear_32px.png at
                  ' resolution 64 looks for Icons\64\gear_64px.png.
                  Dim intUnderscore As Integer = strName.LastIndexOf("_", StringComparison.InvariantCultureIgnoreCase)
                  If intUnderscore >= 0 Then
                    strName = strName.Substring(0, intUnderscore)
                    ' If no matching file exists at that size, the original file is loaded and
                    ' rescaled below.
                    Dim strHighResPath As String = Path.Combine(Directory.GetParent(Path.GetDirectoryName(strIcon)).FullName, resolution.ToString, String.Format("{0}_{1}px{2}", strName, resolution, Path.GetExtension(strIcon)))
                    'Check if Exists
                    If File.Exists(strHighResPath) Then strIcon = strHighResPath
                  End If
                End If

                'Now get the icon
                Try
                  ' A missing or unreadable file still yields an empty square, so the icons after
                  ' it keep their positions in the strip.
                  bmp = New Bitmap(strIcon)
                Catch
                  'Icon could not been read from file, take a placeholder
                  bmp = New Bitmap(resolution, intHeight)
                End Try

                'Check Icon and if not in correct resolution, resize
                If bmp.Height <> resolution OrElse bmp.Width <> resolution Then
                  Dim bmpResized As Bitmap = GetBitmapInSize(bmp, resolution, resolution)
                  bmp.Dispose()
                  bmp = bmpResized
                End If
              End If
            End If
          End If

          ' Three icons at size 32, for example, give a strip 96 pixels wide.
          intWidth += bmp.Width
          lstBitmaps.Add(bmp)
        Next

        'Write Image to bmpIcon
        'Create Image
        bmpIcon = New Bitmap(intWidth, intHeight)
        Using g = Graphics.FromImage(bmpIcon)
          'Collect Images
          Dim iniImagePosition = 0
          'Write in Image
          For Each bmp In lstBitmaps
            ' Each image is drawn at its own size directly after the previous one; parts taller
            ' than the strip are cut off.
            g.DrawImage(bmp, New Rectangle(iniImagePosition, 0, bmp.Width, bmp.Height))
            iniImagePosition += bmp.Width
          Next
        End Using

        'Save Bitmap for backup:
        If File.Exists(_ReturnValue) Then File.Delete(_ReturnValue)
        bmpIcon.Save(_ReturnValue, Imaging.ImageFormat.Png)

        bmpIcon.Dispose()

      Catch ex As Exception
        ' Any failure, including a Settings resource that could not be found, gives an empty path
        ' and a message. The Finally block still disposes every loaded bitmap.
        _ReturnValue = ""
        _messageService?.SendMessage(ex.Message, My.Resources.Language.IconFactory_ErrorCreatingBitmapFromListCaption, MessageReaction.OK, MessageType.Error)
      Finally
        bmpSingleIcon?.Dispose()
        bmpIcon?.Dispose()
        For Each bmp In lstBitmaps
          bmp.Dispose()
        Next
      End Try

      'Return
      Return _ReturnValue
    End Function
#End Region

#Region "Internal Methods"
    ''' <summary>
    ''' Scales an image to fit inside width×height without changing its aspect ratio, centred on a
    ''' transparent canvas. If the size already matches, the same instance is returned, so a caller
    ''' must not dispose the input without first checking the size.
    ''' </summary>
    Private Shared Function GetBitmapInSize(
        ByVal bmp As Bitmap, ByVal width As Integer, ByVal height As Integer) _
        As Bitmap
      If bmp.Width = width And bmp.Height = height Then
        'Nothing to do
        Return bmp
      End If

      'Resize and add images
      Dim bmpReturnValue = New Bitmap(width, height)

      'Calculate transform factor
      Dim dblFactor = {width / bmp.Width, height / bmp.Height}.Min

      'Draw Image
      Using g = Graphics.FromImage(bmpReturnValue)
        Dim X = CInt((width - (bmp.Width * dblFactor)) / 2)
        Dim Y = CInt((height - (bmp.Height * dblFactor)) / 2)

        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
        g.DrawImage(bmp, New Rectangle(X, Y, CInt(bmp.Width * dblFactor), CInt(bmp.Height * dblFactor)))
      End Using

      Return bmpReturnValue
    End Function

    ''' <summary>
    ''' Renders an SVG document centred inside a width×height canvas. The canvas is still returned
    ''' blank if the document has no usable size or rendering fails.
    ''' </summary>
    Friend Shared Function GetBitmapInSize(
        ByVal svgDoc As Svg.SvgDocument,
        ByVal width As Integer,
        ByVal height As Integer) _
        As Bitmap
      Dim bmpReturnValue = New Bitmap(width, height)
      Try
        bmpReturnValue.MakeTransparent()

        'Calculate transform factor
        If Not svgDoc.Height.IsEmpty AndAlso Not svgDoc.Height.Value.Equals(0) AndAlso Not svgDoc.Width.IsEmpty AndAlso Not svgDoc.Width.Value.Equals(0) Then
          Dim dblFactor As Double, iniResizeHeight As Integer, iniResizeWidth As Integer
          ' The viewBox takes priority over Width and Height. For example, a 24×12 viewBox at 32
          ' gives the factor min(1.333, 2.667) = 1.333, so it renders at 32×16.
          If svgDoc.ViewBox.Width > 0 And svgDoc.ViewBox.Height > 0 Then
            dblFactor = {width / svgDoc.ViewBox.Width, height / svgDoc.ViewBox.Height}.Min
            iniResizeHeight = CInt(svgDoc.ViewBox.Height * dblFactor)
            iniResizeWidth = CInt(svgDoc.ViewBox.Width * dblFactor)
          Else
            dblFactor = {width / svgDoc.Width.Value, height / svgDoc.Height.Value}.Min
            iniResizeHeight = CInt(svgDoc.Height.Value * dblFactor)
            iniResizeWidth = CInt(svgDoc.Width.Value * dblFactor)
          End If

          Dim bmpScaled As Bitmap = Nothing

          Dim blnError = False
          Try
            ' If drawing at the scaled size throws ArgumentException, the document is drawn at its
            ' own size and then scaled using the Bitmap constructor.
            bmpScaled = svgDoc.Draw(iniResizeWidth, iniResizeHeight)
          Catch ex As ArgumentException
            blnError = True
          End Try

          If blnError Then
            Try
              Using bmp = svgDoc.Draw
                bmpScaled = New Bitmap(bmp, iniResizeWidth, iniResizeHeight)
              End Using
              blnError = False
            Catch ex As ArgumentException
            End Try
          End If

          If Not blnError AndAlso bmpScaled IsNot Nothing Then
            'Draw Image
            Using g = Graphics.FromImage(bmpReturnValue)
              ' Centres the rendered image; for example, 32×16 inside 32×32 is placed at Y=8.
              Dim X = CInt((width - bmpScaled.Width) / 2)
              Dim Y = CInt((height - bmpScaled.Height) / 2)
              g.DrawImage(bmpScaled, New Rectangle(X, Y, bmpScaled.Width, bmpScaled.Height))
            End Using

            bmpScaled.Dispose()
          ElseIf bmpScaled IsNot Nothing Then
            bmpReturnValue = New Bitmap(bmpScaled)
            bmpScaled.Dispose()
          End If
        End If
      Catch
      End Try

      ' Other exceptions are swallowed, so callers always get a canvas of the requested size, even
      ' if it is blank.
      Return bmpReturnValue
    End Function
#End Region
  End Class

End Namespace
