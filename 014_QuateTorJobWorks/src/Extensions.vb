Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop

''' <summary>
''' Contains some extension methods for a wpf window.
''' </summary>
Module Extensions

    ''' <summary>
    ''' Index values for GetWindowLong and SetWindowLong: -16 selects the window style and -20 the
    ''' extended style.
    ''' </summary>
    Private Const GwlStyle As Integer = -16
    Private Const GwlExstyle As Integer = -20
    Private Const WsExDlgmodalframe As Integer = &H1
    Private Const WsMaximizebox As Integer = &H10000
    Private Const WsMinimizebox As Integer = &H20000
    Private Const WmSetIcon As UInt32 = &H80
    ''' <summary>
    ''' Combined below as 1 Or 2 Or 4 Or 32 = 39. This keeps size, position and z-order and only
    ''' applies the frame change.
    ''' </summary>
    Private Const SwpFramechanged = 32
    Private Const SwpNomove = 2
    Private Const SwpNosize = 1
    Private Const SwpNozorder = 4

    <DllImport("user32.dll", EntryPoint:="GetWindowLong")>
    Private Function GetWindowLong(hwnd As IntPtr, index As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Private Function SetWindowLong(hwnd As IntPtr, index As Integer, value As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Function SendMessage(hwnd As IntPtr, msg As UInt32, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowPos")>
    Private Function SetWindowPos(hwnd As IntPtr, hwndInsertAfter As IntPtr, x As Integer, y As Integer, width As Integer, height As Integer, flags As UInt32) As Boolean
    End Function

    ''' <summary>
    ''' Hides the minimize and maximize buttons of a WPF window.
    ''' </summary>
    ''' <param name="window">The window you want to hide the buttons.</param>
    <System.Runtime.CompilerServices.Extension()>
    Friend Sub HideMinimizeAndMaximizeButtons(window As Window)
        ' Handle is IntPtr.Zero until the window's Win32 handle exists. Called before that, these
        ' calls have no effect.
        Dim hwnd = New WindowInteropHelper(window).Handle
        Dim currentStyle = GetWindowLong(hwnd, GwlStyle)

        ' Clears only the two button bits and preserves every other style bit.
        SetWindowLong(hwnd, GwlStyle, (currentStyle And Not WsMaximizebox And Not WsMinimizebox))
    End Sub

    ''' <summary>
    ''' Hides the icon in the task bar.
    ''' </summary>
    ''' <param name="window">The window instance which buttons neets to be hidden.</param>
    <System.Runtime.CompilerServices.Extension()>
    Friend Sub HideIcon(window As Window)
        Dim hwnd = New WindowInteropHelper(window).Handle
        Dim extendedStyle = GetWindowLong(hwnd, GwlExstyle)

        ' The modal-frame extended style drops the caption icon. SetWindowPos with FrameChanged is
        ' needed so that Windows redraws the frame with the new style.
        SetWindowLong(hwnd, GwlExstyle, extendedStyle Or WsExDlgmodalframe)
        SetWindowPos(hwnd, IntPtr.Zero, 0, 0, 0, 0, SwpNomove Or SwpNosize Or SwpNozorder Or SwpFramechanged)
        ' WM_SETICON with wParam 1 (big icon) and then 0 (small icon), both with a zero icon
        ' handle, clears both icons.
        SendMessage(hwnd, WmSetIcon, New IntPtr(1), IntPtr.Zero)
        SendMessage(hwnd, WmSetIcon, IntPtr.Zero, IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' Sets the owner of a WPF window (only possible for non WPF windows).
    ''' </summary>
    ''' <param name="window">The window you want to set the owner.</param>
    ''' <param name="handle">The window handle to be assigned.</param>
    <System.Runtime.CompilerServices.Extension()>
    Sub SetOwner(window As Window, handle As IntPtr)

        ' Owner takes a raw Win32 handle, so a non-WPF window such as the CAD frame can own the
        ' WPF window.
        Dim helper = New WindowInteropHelper(window)
        helper.Owner = handle
    End Sub

    ''' <summary>
    ''' Sets the position of the WPF window to the center of the placement of the given non WPF window.
    ''' </summary>
    ''' <param name="window">The window you want to set the center.</param>
    ''' <param name="ownerLeft">The left coordinate of the position of the given window.</param>
    ''' <param name="ownerWidth">The width of the given window.</param>
    ''' <param name="ownerTop">The top coordinate of the position of the given window.</param>
    ''' <param name="ownerHeight">The height of the given window.</param>
    ''' <param name="ownerState">The state of the given window (minimized, maximized).</param>
    <System.Runtime.CompilerServices.Extension()>
    Sub SetStartupLocationCenterNonWpfOwner(window As Window, ownerLeft As Double, ownerWidth As Double,
                                               ownerTop As Double, ownerHeight As Double, ownerState As WindowState)
        ' A maximized owner's coordinates are not used. The window is centered on the screen
        ' instead.
        If ownerState = WindowState.Maximized Then
            window.WindowStartupLocation = WindowStartupLocation.CenterScreen
            Return
        End If
        window.WindowStartupLocation = WindowStartupLocation.Manual
        ' Example: left 100, owner width 1200, window width 400 gives 100 + (1200 - 400) / 2 =
        ' 500. Width and Height must be set explicitly, because the WPF default is NaN and would
        ' make Left and Top NaN.
        window.Left = ownerLeft + (ownerWidth - window.Width) / 2
        window.Top = ownerTop + (ownerHeight - window.Height) / 2
    End Sub
End Module
