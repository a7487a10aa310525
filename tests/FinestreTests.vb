''' <summary>
''' The main window and the settings dialog.
''' </summary>
Public Class FinestreTests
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

    <Fact>
    Public Sub SettingsPreselectsThePortAndOkReturnsTheChosenOne()
        Using Strumento As New Instrumento("/dev/ttyUSB90", Muto:=True), Altro As New Instrumento("/dev/ttyUSB91", Muto:=True)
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
