''' <summary>
''' Extends the window's glass frame into its client area through dwmapi, which exists on
''' Windows 6 (Vista) and later only; elsewhere composition counts as off.
''' </summary>
Friend NotInheritable Class DwmFrame

    ''' <summary>
    ''' Sequential layout keeps the four integers in declared order (left, right, top, bottom),
    ''' which is the order the native call reads them in.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Friend Structure GlassMargins
        Friend Left As Integer
        Friend Right As Integer
        Friend Top As Integer
        Friend Bottom As Integer

        ''' <summary>
        ''' The parameters come in a different order from the fields, so WndProc's call (0, upper
        ''' strip height, 0, lower strip height) sets Top and Bottom to the two tool strip heights.
        ''' </summary>
        Friend Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Structure

    <Runtime.InteropServices.DllImport("dwmapi.dll")>
    Private Shared Function DwmIsCompositionEnabled(ByRef enabled As Boolean) As Integer
    End Function

    <Runtime.InteropServices.DllImport("dwmapi.dll")>
    Private Shared Function DwmExtendFrameIntoClientArea(ByVal handle As IntPtr, ByRef margins As GlassMargins) As Integer
    End Function

    Friend Shared Function IsCompositionEnabled() As Boolean
        Dim enabled As Boolean = False
        ' The DllImport binds only when first called, so skipping the call on other systems keeps
        ' dwmapi.dll from being loaded there.
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6 Then
            DwmIsCompositionEnabled(enabled)
        End If
        Return enabled
    End Function

    ''' <summary>
    ''' WndProc calls this only after IsCompositionEnabled returns True.
    ''' </summary>
    Friend Shared Sub ExtendFrame(ByVal handle As IntPtr, ByVal margins As GlassMargins)
        DwmExtendFrameIntoClientArea(handle, margins)
    End Sub

End Class
