Imports System.IO.Path
Imports System.IO.File
Imports Microsoft.WindowsAPICodePack.Taskbar
''' <summary>
''' Main window that keeps one setup profile in memory and runs every File menu action on it.
''' Editing the profile sets daSalvare, and both closing the window and opening another profile
''' check that flag before the current profile is discarded. NomeProfilo holds the path used by
''' plain Save; an empty path makes Save ask for a name. Every instrument action follows the same
''' order on CP4: open the port, read the configuration, act, then close the port, skipping each
''' step once one has failed. Both device objects raise the same transfer events, so one progress
''' bar and the taskbar button show either a profile send or a firmware update.
''' </summary>
Public Class FMain
    Private WithEvents CP4UPDATER1 As New CCheckPoint4updater
    Private WithEvents CP4 As New CCheckPoint4
    ''' <summary>
    ''' Read by the shared UpdateTransfer handler: while it is False, every progress event asks the
    ''' sender to stop. mnuUpdate_Click and the profile send set it to True just before their
    ''' transfer starts.
    ''' </summary>
    Private Esegui As Boolean
    ''' <summary>
    ''' Path of the profile file last opened or saved. Empty means the profile has no file yet, so
    ''' plain Save acts like Save As.
    ''' </summary>
    Private NomeProfilo As String = ""
    Private Profilo As New CP4profilo
    ''' <summary>
    ''' Unsaved-changes flag. It is set when the edit dialog closes with OK and cleared only by a
    ''' successful save or by answering No before opening another profile.
    ''' </summary>
    Private daSalvare As Boolean = False

    Private Sub FMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If daSalvare Then
            ' Answering No falls through and lets the form close without saving.
            Dim r As MsgBoxResult = MsgBox("Save changes?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            If r = MsgBoxResult.Yes Then
                ' If the save fails, or its file dialog is cancelled, the form stays open so the
                ' edits are kept.
                If Not (SalvaProfilo(Profilo, False)) Then e.Cancel = True

            End If
            If r = MsgBoxResult.Cancel Then e.Cancel = True
        End If
    End Sub

    Private Sub FMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A hidden mode: when one exact command-line argument is present, the assembler export and
        ' the settings items become visible; otherwise they stay hidden.
        Dim PM As Boolean = False
        Dim args() As String = Environment.GetCommandLineArgs()
        For Each str As String In args
            If str = "Dario" Then
                PM = True
            End If
        Next
        Me.Text = "New - " & My.Application.Info.Title
        ' The minor version is padded to two digits, so version 4.5 is shown as "Version 4.05".
        Me.lblVersione.Text = "Version " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
        WriteProfileAsAssemblerFileToolStripMenuItem.Visible = PM
        SettingsMenuItem.Visible = PM
        sep02.Visible = SettingsMenuItem.Visible

        Me.mnuFile.Text = "&File"

        Me.mnuUpdate.Text = "&Update firmware..."

        Me.mnuExit.Text = "E&xit"

        Me.lblVersione.Visible = True
        Me.mnuFile.Visible = True

        ' These items start disabled. NomeFile and mnuSetProfile_Click enable them once a profile
        ' has been opened, saved or edited.
        SaveProfileAsToolStripMenuItem.Enabled = False
        SaveProfileToolStripMenuItem.Enabled = False
        SendProfileToInstrumentToolStripMenuItem.Enabled = False
        WriteProfileAsAssemblerFileToolStripMenuItem.Enabled = False
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Close()
    End Sub

    Private Sub mnuUpdate_Click(sender As Object, e As EventArgs) Handles mnuUpdate.Click
        ' Mostra finestra per scelta della COM
        FSceltaPorta.PortaEthernet = True
        FSceltaPorta.PortaUSB = False
        FSceltaPorta.PortaSeriale = True
        FSceltaPorta.Porta = My.Settings.CommPort
        If FSceltaPorta.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The chosen port is saved to settings before the file dialog, so it is kept even if
            ' the file choice is then cancelled.
            My.Settings.CommPort = FSceltaPorta.Porta

            OpenFileDialog1.Title = "Select firmware update file"
            OpenFileDialog1.Filter = "Memory file (*.atm)|*.atm"
            OpenFileDialog1.DefaultExt = "atm"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.InitialDirectory = My.Settings.PathFileAsm
            Dim dr As DialogResult = OpenFileDialog1.ShowDialog()
            Dim Ris As Boolean
            If dr = DialogResult.OK Then
                ' The normal protocol is used once before the update: open the port, read the
                ' configuration and, only if both worked, send ResetCPU. The port is closed in
                ' every case, and a failure here does not stop the update attempt.
                Ris = CP4.ApriComunicazione(My.Settings.CommPort)
                If Ris Then Ris = CP4.LeggiConfigurazione()
                If Ris Then CP4.ResetCPU(34, 167)
                CP4.ChiudiComunicazione()
                ' Lets the update run. With Esegui still False, the first progress event would ask
                ' the updater to cancel.
                Esegui = True
                If CP4UPDATER1.UpdateFirmware(My.Settings.CommPort, OpenFileDialog1.FileName, False) Then
                    ' The file's folder is remembered only when the update reports success.
                    My.Settings.PathFileAsm = GetDirectoryName(OpenFileDialog1.FileName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles errors from CP4 only. The taskbar button turns to the error state only while the
    ''' progress bar is visible, so errors outside a transfer show just the message box.
    ''' </summary>
    Private Sub CP4_Errore(Codice As CCheckPoint4.ErrCode) Handles CP4.Errore
        If TaskbarManager.IsPlatformSupported Then
            If pbAvanzamento.Visible Then TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Error)
        End If

        Select Case Codice
            Case CCheckPoint4.ErrCode.ERRCOMM
                MsgBox("Communication failed", MsgBoxStyle.Exclamation)
            Case CCheckPoint4.ErrCode.ERRWRITEMODE
                MsgBox("Instrument non ready to go in configuration mode", MsgBoxStyle.Exclamation)
            Case Else
                MsgBox("Unknow error", MsgBoxStyle.Exclamation)
        End Select
    End Sub
    Private Sub CP4UPDATER1_Errore(Codice As CCheckPoint4updater.ErrCode) Handles CP4UPDATER1.Errore
        If TaskbarManager.IsPlatformSupported Then
            If pbAvanzamento.Visible Then TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Error)
        End If

        Select Case Codice
            Case CCheckPoint4updater.ErrCode.ERRFALLITO
                MsgBox("Failed!", MsgBoxStyle.Critical, My.Application.Info.AssemblyName)

            Case CCheckPoint4updater.ErrCode.ERRNOANSW
                MsgBox("The Instrument does not answer" & vbCrLf & "Switch on the instrument while pressing R and UP", MsgBoxStyle.Critical, My.Application.Info.AssemblyName)
            Case CCheckPoint4updater.ErrCode.ERRNOCOMPAT
                MsgBox("The instrument is not compatible with this software", MsgBoxStyle.Exclamation, My.Application.Info.AssemblyName)
            Case CCheckPoint4updater.ErrCode.ERRTX
                MsgBox("Communication error", MsgBoxStyle.Exclamation, My.Application.Info.AssemblyName)
            Case CCheckPoint4updater.ErrCode.WRONGFILE
                MsgBox("The file is not compatible with this instrument", MsgBoxStyle.Exclamation, My.Application.Info.AssemblyName)
            Case Else
                MsgBox("Failed!", MsgBoxStyle.Critical, My.Application.Info.AssemblyName)
        End Select
    End Sub

    ''' <summary>
    ''' Shared by both device objects. Size becomes the bar maximum, so later Trasfered values must
    ''' stay between 0 and Size; otherwise setting Value throws.
    ''' </summary>
    Private Sub CP4UPDATER1_StartTransfer(Size As Integer) Handles CP4UPDATER1.StartTransfer, CP4.StartTransfer
        pbAvanzamento.Maximum = Size
        pbAvanzamento.Value = 0
        pbAvanzamento.Visible = True
        If TaskbarManager.IsPlatformSupported Then
            TaskbarManager.Instance.SetProgressValue(pbAvanzamento.Value, pbAvanzamento.Maximum)
            TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
        End If
    End Sub

    Private Sub CP4UPDATER1_UpdateTransfer(Trasfered As Integer, ByRef Annulla As Boolean) Handles CP4UPDATER1.UpdateTransfer, CP4.UpdateTransfer
        pbAvanzamento.Value = Trasfered
        If TaskbarManager.IsPlatformSupported Then
            TaskbarManager.Instance.SetProgressValue(pbAvanzamento.Value, pbAvanzamento.Maximum)
        End If
        ' Annulla is passed ByRef, so the value written here (Not Esegui) is what the sender
        ' receives back after each progress step.
        Annulla = Not (Esegui)
    End Sub

    ''' <summary>
    ''' Runs whether or not the transfer succeeded. Eseguito is not read, and the bar is simply
    ''' hidden and the taskbar progress cleared.
    ''' </summary>
    Private Sub CP4UPDATER1_EndTransfer(Eseguito As Boolean) Handles CP4UPDATER1.EndTransfer, CP4.EndTransfer
        If TaskbarManager.IsPlatformSupported Then
            TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.NoProgress)
        End If
        pbAvanzamento.Visible = False
    End Sub

    Private Sub SettingsMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsMenuItem.Click
        FSettings.Porta = My.Settings.CommPort
        If FSettings.ShowDialog = DialogResult.OK Then
            ' The port from the settings dialog is stored only on OK.
            My.Settings.CommPort = FSettings.Porta
        End If
    End Sub

    Private Sub SetUserPasswordMenuItem_Click(sender As Object, e As EventArgs) Handles SetUserPasswordMenuItem.Click
        ScriviPassword(1)
    End Sub

    Private Sub SetConfiguratioPasswordMenuItem_Click(sender As Object, e As EventArgs) Handles SetConfiguratioPasswordMenuItem.Click
        ScriviPassword(2)
    End Sub

    ''' <summary>
    ''' IPassword selects the password: the user item passes 1 and the configuration item passes 2.
    ''' Each step runs only if every earlier step returned True, and the function value carries that
    ''' result. Cancelling the dialog returns False without touching the port.
    ''' </summary>
    Public Function ScriviPassword(IPassword As Integer) As Boolean
        ' Mostra finestra per ottenere l'oizione dell'utente
        If FPassword.ShowDialog = DialogResult.OK Then
            ScriviPassword = CP4.ApriComunicazione(My.Settings.CommPort)
            If ScriviPassword Then ScriviPassword = CP4.LeggiConfigurazione()
            If ScriviPassword Then
                ScriviPassword = CP4.TestPassword(IPassword, FPassword.PasswordOld)
                ' The new password must be between 0 and 9999. For example, 12345 makes this
                ' False, so nothing is written and no message appears.
                If ScriviPassword Then ScriviPassword = ((FPassword.PasswordNew <= 9999) And (FPassword.PasswordNew >= 0))
                If ScriviPassword Then ScriviPassword = CP4.WritePassword(IPassword, FPassword.PasswordNew)
            End If
            ' The configuration is written back only after the old password matched and the new
            ' one was stored. The port is closed whatever happened, as long as the dialog was
            ' confirmed.
            If ScriviPassword Then ScriviPassword = CP4.WriteConfigurazione()
            If ScriviPassword Then MsgBox("Sucessful", MsgBoxStyle.Information)

            CP4.ChiudiComunicazione()


        End If
    End Function

    Private Sub mnuSetProfile_Click(sender As Object, e As EventArgs) Handles mnuSetProfile.Click


        ' The dialog edits the form's current profile. Only OK marks it unsaved and enables
        ' save-as, send and export.
        FProfilo1.Profilo = Profilo
        If FProfilo1.ShowDialog = DialogResult.OK Then
            daSalvare = True
            SaveProfileAsToolStripMenuItem.Enabled = True
            SendProfileToInstrumentToolStripMenuItem.Enabled = True
            WriteProfileAsAssemblerFileToolStripMenuItem.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Cancelling the dialog returns False and leaves the current name and title unchanged. A load
    ''' failure clears NomeProfilo, so the next Save asks for a file name.
    ''' </summary>
    Private Function ApriProfilo(Profilo As CP4profilo) As Boolean

        OpenFileDialog1.Title = "Open prifile"
        OpenFileDialog1.Filter = "Check Point 4 profile (*.cp4setup)|*.cp4setup"
        OpenFileDialog1.DefaultExt = "cp4setup"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.InitialDirectory = My.Settings.PathProfili
        Dim dr As DialogResult = OpenFileDialog1.ShowDialog()

        If dr = DialogResult.OK Then
            ApriProfilo = Profilo.CaricaFile(OpenFileDialog1.FileName)
            If ApriProfilo Then
                NomeFile(OpenFileDialog1.FileName)
                SendProfileToInstrumentToolStripMenuItem.Enabled = True
            Else
                NomeProfilo = ""
                Me.Text = My.Application.Info.Title
                MsgBox("Open file error", MsgBoxStyle.Critical)
            End If
        End If

    End Function
    Private Function SalvaProfilo(Profilo As CP4profilo, ChiediNome As Boolean) As Boolean
        Dim NomeFileSave As String
        SalvaProfilo = False
        Dim r As DialogResult = DialogResult.OK
        ' ChiediNome forces the dialog; otherwise it appears only when the profile has no file
        ' yet. Cancelling leaves r not OK, so the function returns False and callers treat the
        ' profile as unsaved.
        If ChiediNome Or (NomeProfilo = "") Then
            SaveFileDialog1.Title = "Save profile as"
            SaveFileDialog1.Filter = "Check Point 4 profile (*.cp4setup)|*.cp4setup"
            SaveFileDialog1.DefaultExt = "cp4setup"
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.InitialDirectory = My.Settings.PathProfili
            r = SaveFileDialog1.ShowDialog()
            NomeFileSave = SaveFileDialog1.FileName
        Else
            NomeFileSave = NomeProfilo
        End If
        If r = DialogResult.OK Then
            SalvaProfilo = Profilo.SalvaFile(NomeFileSave)
            If SalvaProfilo Then
                NomeFile(NomeFileSave)
            Else
                MsgBox("Save file error", MsgBoxStyle.Critical)
            End If
        End If
    End Function

    ''' <summary>
    ''' Common bookkeeping after a successful open or save. It keeps the path for plain Save, shows
    ''' the file name in the title, stores the folder as the start folder for later profile dialogs,
    ''' and enables the save and export items.
    ''' </summary>
    Private Sub NomeFile(NomeFile As String)
        NomeProfilo = NomeFile
        Me.Text = GetFileNameWithoutExtension(NomeProfilo) & " - " & My.Application.Info.Title
        My.Settings.PathProfili = GetDirectoryName(NomeFile)
        SaveProfileToolStripMenuItem.Enabled = True
        SaveProfileAsToolStripMenuItem.Enabled = True
        WriteProfileAsAssemblerFileToolStripMenuItem.Enabled = True
    End Sub

    Private Sub OpenProfileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenProfileToolStripMenuItem.Click
        If daSalvare Then
            ' Same Yes/No/Cancel box as on closing. Cancel, or a failed save, leaves daSalvare
            ' True, so the open below is skipped.
            Dim r As MsgBoxResult = MsgBox("Save changes?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            If r = MsgBoxResult.Yes Then
                If SalvaProfilo(Profilo, False) Then daSalvare = False

            End If
            If r = MsgBoxResult.No Then
                daSalvare = False
            End If

        End If
        If Not daSalvare Then ApriProfilo(Profilo)
    End Sub

    Private Sub SaveProfileAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveProfileAsToolStripMenuItem.Click
        If SalvaProfilo(Profilo, True) Then daSalvare = False
    End Sub

    Private Sub SendProfileToInstrumentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SendProfileToInstrumentToolStripMenuItem.Click
        Dim Ris As Boolean
        FSceltaPorta.PortaEthernet = True
        FSceltaPorta.PortaUSB = False
        FSceltaPorta.PortaSeriale = True
        FSceltaPorta.Porta = My.Settings.CommPort
        If FSceltaPorta.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            My.Settings.CommPort = FSceltaPorta.Porta
            Ris = CP4.ApriComunicazione(My.Settings.CommPort)
            If Ris Then Ris = CP4.LeggiConfigurazione()
            If Ris Then
                ' Estensioni from the read configuration must be 1 to 4. A value of 0, or 5 and
                ' above, stops the send with a message.
                If (CP4.Estensioni = 0) Or (CP4.Estensioni > 4) Then
                    MsgBox("The instrument is newer than this program." & vbCrLf & "Please use the new version.", MsgBoxStyle.Exclamation)
                    Ris = False
                End If
                If Ris Then
                    Esegui = True
                    Ris = Profilo.Invia(CP4)
                    If Ris Then
                        MsgBox("Successfully", MsgBoxStyle.Information, My.Application.Info.AssemblyName)
                    End If
                End If
            Else
                MsgBox("communication failed")

            End If

            ' The port is closed on every path once the port dialog has been confirmed.
            CP4.ChiudiComunicazione()

        End If
    End Sub

    Private Sub WriteProfileAsAssemblerFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WriteProfileAsAssemblerFileToolStripMenuItem.Click
        Dim Ris As Boolean
        ' These defaults equal the values chosen by answering No.
        Dim FlashSize As Byte = 8
        Dim EEpromsize As Byte = 8
        Dim NumOfPage As Integer = 4
        SaveFileDialog1.Title = "Save assembler file"
        SaveFileDialog1.Filter = "MPLAB assembler (*.asm)|*.asm"
        SaveFileDialog1.DefaultExt = "asm"
        ' The proposed name and folder both come from the last exported file kept in
        ' My.Settings.MenuFile.
        SaveFileDialog1.FileName = GetFileName(My.Settings.MenuFile)
        SaveFileDialog1.InitialDirectory = GetDirectoryName(My.Settings.MenuFile)
        Dim dr As DialogResult = SaveFileDialog1.ShowDialog()
        If dr = DialogResult.OK Then
            ' No is the default button. Yes selects 8, 4, 3, No selects 8, 8, 4, and Cancel skips
            ' writing.
            dr = MsgBox("Is the old hardware version 1 (before 19/06/2017)?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2)
            If dr = System.Windows.Forms.DialogResult.Yes Then
                FlashSize = 8
                EEpromsize = 4
                NumOfPage = 3
            End If
            If dr = System.Windows.Forms.DialogResult.No Then
                FlashSize = 8
                EEpromsize = 8
                NumOfPage = 4
            End If
            If Not (dr = Windows.Forms.DialogResult.Cancel) Then
                Ris = Profilo.CreaFileAsm(SaveFileDialog1.FileName, FlashSize, EEpromsize, NumOfPage)
                If Ris Then
                    ' The saved path becomes the default name and folder for the next export.
                    My.Settings.MenuFile = SaveFileDialog1.FileName
                    MsgBox("Successfully", MsgBoxStyle.Information, My.Application.Info.AssemblyName)
                Else
                    MsgBox("Save file error", MsgBoxStyle.Critical)
                End If
            End If
        End If
    End Sub

    Private Sub SaveProfileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveProfileToolStripMenuItem.Click
        If SalvaProfilo(Profilo, False) Then daSalvare = False
    End Sub
End Class
