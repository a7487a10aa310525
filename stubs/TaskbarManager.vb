' STAND-IN for the Windows shell's taskbar library (Microsoft.WindowsAPICodePack.Taskbar), which
' no package registry serves. It holds only what FMain calls. The taskbar button progress exists
' on Windows 7 and later alone, so elsewhere IsPlatformSupported is False and FMain skips it.
Namespace Global.Microsoft.WindowsAPICodePack.Taskbar

    Public Enum TaskbarProgressBarState
        NoProgress = 0
        Normal = 2
        [Error] = 4
    End Enum

    Public Class TaskbarManager
        Private Shared _instance As TaskbarManager

        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(6, 1)
            End Get
        End Property

        Public Shared ReadOnly Property Instance As TaskbarManager
            Get
                If _instance Is Nothing Then _instance = New TaskbarManager
                Return _instance
            End Get
        End Property

        ' There is no shell here to show the button's progress, so these two do nothing.
        Public Sub SetProgressState(state As TaskbarProgressBarState)
        End Sub

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
        End Sub
    End Class
End Namespace
