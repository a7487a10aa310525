Namespace My
    ''' <summary>
    ''' Application framework settings: FMain is the main form, the application ends when it
    ''' closes, and My.Settings is saved on the way out.
    ''' </summary>
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThrough()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CheckPoint4setup.FMain
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            If Me.SaveMySettingsOnExit Then
                ' Mono writes a setting that still holds its default as empty, which would replace
                ' that default in the next run, so each one is set to its own value first.
                For Each Impostazione As Global.System.Configuration.SettingsProperty In My.Settings.Properties
                    My.Settings(Impostazione.Name) = My.Settings(Impostazione.Name)
                Next
                My.Settings.Save()
            End If
        End Sub
    End Class
End Namespace
