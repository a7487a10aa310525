''' <summary>
''' The main window and the settings dialog.
''' </summary>
Public Class FinestreTests
    ''' <summary>
    ''' Show raises the form's first Load, so these checks see the state FMain sets up on start.
    ''' Available tells whether a menu item is shown at all, and Enabled whether a shown one can be
    ''' clicked: two items are hidden, while saving and sending are shown but greyed.
    ''' </summary>
    <Fact>
    Public Sub MainWindowStartsWithANewProfileAndTheHiddenItemsHidden()
        Using Finestra As New FMain
            Finestra.Show()
            Assert.StartsWith("New - ", Finestra.Text)
            Assert.StartsWith("Version ", Finestra.lblVersione.Text)
            Assert.True(Finestra.OpenProfileToolStripMenuItem.Available)
            Assert.True(Finestra.mnuSetProfile.Available)
            Assert.False(Finestra.WriteProfileAsAssemblerFileToolStripMenuItem.Available)
            Assert.False(Finestra.SettingsMenuItem.Available)
            Assert.False(Finestra.SaveProfileToolStripMenuItem.Enabled)
            Assert.False(Finestra.SendProfileToInstrumentToolStripMenuItem.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Send profile from the File menu: a timer answers the port dialog with the stand-in's port
    ''' and closes the message box that ends the job.
    ''' </summary>
    <Fact>
    Public Sub SendProfileFromTheMenuRunsToTheEndOfSetup()
        ' Each test uses its own link name, so it cannot clash with another test's link. This
        ' forms Timer raises Tick on the UI thread through whatever message loop is running, a
        ' modal dialog's included, so it can answer the dialogs that the click below opens and
        ' waits on.
        Using Strumento As New Instrumento("/dev/ttyUSB89", "--level 4"), Finestra As New FMain, Risposte As New Timer With {.Interval = 200}
            AddHandler Risposte.Tick, Sub()
                                          ' OpenForms is copied first because closing a form while
                                          ' enumerating it would change the collection.
                                          For Each Dialogo As Form In Application.OpenForms.Cast(Of Form).ToList()
                                              If TypeOf Dialogo Is FSceltaPorta Then
                                                  DirectCast(Dialogo, FSceltaPorta).ElencoPorte.SelectedItem = Strumento.Porta
                                                  DirectCast(Dialogo, FSceltaPorta).cmdOK.PerformClick()
                                              ElseIf Dialogo IsNot Finestra Then
                                                  Dialogo.Close()
                                              End If
                                          Next
                                      End Sub
            Finestra.Show()
            Risposte.Start()
            ' The item starts greyed, as the first test checks, so it is enabled here for the
            ' click to act.
            Finestra.SendProfileToInstrumentToolStripMenuItem.Enabled = True
            Finestra.SendProfileToInstrumentToolStripMenuItem.PerformClick()
            Assert.True(Strumento.Attendi("end of setup"))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsPreselectsThePortAndOkReturnsTheChosenOne()
        Using Strumento As New Instrumento("/dev/ttyUSB90", Muto:=True), Altro As New Instrumento("/dev/ttyUSB91", Muto:=True)
            ' Porta is set before Show so the dialog can preselect it, and a second mute port is
            ' open so the list has another entry to pick.
            Using Dialogo As New FSettings With {.Porta = "/dev/ttyUSB90"}
                Dialogo.Show()
                Assert.Equal("/dev/ttyUSB90", Dialogo.ElencoPorte.SelectedItem)
                Dialogo.ElencoPorte.SelectedItem = "/dev/ttyUSB91"
                Dialogo.cmdOK.PerformClick()
                Assert.Equal(DialogResult.OK, Dialogo.DialogResult)
                Assert.Equal("/dev/ttyUSB91", Dialogo.Porta)
            End Using
        End Using
    End Sub
End Class
