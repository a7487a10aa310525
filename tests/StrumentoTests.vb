Imports InputType = CheckPoint4setup.CP4profilo.InputType
Imports OutputType = CheckPoint4setup.CP4profilo.OutputType

''' <summary>
''' The jobs that talk to the instrument through CCheckPoint4, in the order FMain runs them, with
''' the instrument stand-in on the far end of the port.
''' </summary>
Public Class StrumentoTests
    <Fact>
    Public Sub SendProfileStoresTextMemoryInputsOutputsAndEndOfSetup()
        Dim Profilo As New CP4profilo With {.Lingua = 1}
        Profilo.FunzioneInput(3) = InputType.IN_RESET
        Profilo.FunzioneOutput(5) = OutputType.OUT_BEEPER
        Using Strumento As New Instrumento("/dev/ttyUSB92", "--level 4 --inputs 8 --outputs 8")
            Dim CP4 As CCheckPoint4 = Strumento.Collega()
            Dim Fine As Boolean? = Nothing
            AddHandler CP4.EndTransfer, Sub(Eseguito) Fine = Eseguito
            Assert.Equal(4, CP4.Estensioni)
            Assert.True(Profilo.Invia(CP4))
            CP4.ChiudiComunicazione()

            Assert.True(Fine)
            Assert.True(Strumento.Attendi("end of setup"))
            Dim Testo As String = Strumento.Righe.Find(Function(r) r.StartsWith("text memory: "))
            Assert.Contains("Configurazione", Testo)
            Assert.DoesNotContain("Configuration", Testo)
            Assert.Contains("configuration address 23 = 8", Strumento.Righe)
            Assert.Contains("configuration address 20 = 0", Strumento.Righe)
            Assert.Contains("configuration address 33 = 8", Strumento.Righe)

            ' A progress handler that asks to stop ends the send before the setup is written.
            AddHandler CP4.UpdateTransfer, Sub(Trasfered As Integer, ByRef Annulla As Boolean) Annulla = True
            Assert.True(CP4.ApriComunicazione(Strumento.Porta))
            Assert.False(Profilo.Invia(CP4))
            Assert.False(Fine)
            CP4.ChiudiComunicazione()
        End Using
    End Sub

    ''' <summary>
    ''' Levels 2 and 3 write function and index to two addresses; levels 0 and 1 send port, function
    ''' and index in one frame, with the fixed counts of 8 inputs and 4 outputs.
    ''' </summary>
    <Fact>
    Public Sub InputsAndOutputsUseTheLayoutOfTheLevel()
        Using Strumento As New Instrumento("/dev/ttyUSB93", "--level 2")
            Dim CP4 As CCheckPoint4 = Strumento.Collega()
            Assert.True(CP4.SetupInput(3, InputType.IN_RESET, 5))
            Assert.True(CP4.SetupOutput(1, OutputType.OUT_RED, 2))
            CP4.ChiudiComunicazione()
            Assert.True(Strumento.Attendi("configuration address 41 = 2"))
            For Each Riga In {"configuration address 23 = 8", "configuration address 31 = 5", "configuration address 37 = 6"}
                Assert.Contains(Riga, Strumento.Righe)
            Next
        End Using
        Using Strumento As New Instrumento("/dev/ttyUSB94", "--level 1")
            Dim CP4 As CCheckPoint4 = Strumento.Collega()
            Assert.Equal(4, CInt(CP4.OutputCount))
            Assert.True(CP4.SetupInput(3, InputType.IN_RESET, 5))
            Assert.True(CP4.SetupOutput(1, OutputType.OUT_RED, 2))
            Assert.False(CP4.SetupOutput(4, OutputType.OUT_RED, 0))
            CP4.ChiudiComunicazione()
            Assert.True(Strumento.Attendi("output 1: function 6, index 2"))
            Assert.Contains("input 3: function 8, index 5", Strumento.Righe)
        End Using
    End Sub

    ''' <summary>
    ''' FMain.ScriviPassword's steps for both slots: the old password must match before the new one
    ''' is written and the setup ended.
    ''' </summary>
    <Fact>
    Public Sub SetPasswordNeedsTheRightOldPassword()
        Using Strumento As New Instrumento("/dev/ttyUSB95", "--user 1234 --config 9724")
            Dim CP4 As CCheckPoint4 = Strumento.Collega()
            Assert.True(CP4.TestPassword(1, 1234))
            Assert.True(CP4.WritePassword(1, 4321))
            Assert.True(CP4.WriteConfigurazione())
            Assert.True(CP4.TestPassword(1, 4321))
            Assert.False(CP4.TestPassword(2, 1234))
            Assert.True(CP4.TestPassword(2, 9724))
            Assert.True(CP4.WritePassword(2, 9999))
            CP4.ChiudiComunicazione()
            Assert.True(Strumento.Attendi("password 2 = 9999"))
            Assert.Contains("password 1 = 4321", Strumento.Righe)
            Assert.Contains("end of setup", Strumento.Righe)
        End Using
    End Sub

    <Fact>
    Public Sub NoInstrumentAnsweringFailsTheConfigurationRead()
        Using Strumento As New Instrumento("/dev/ttyUSB96", Muto:=True)
            Dim CP4 As New CCheckPoint4
            Assert.True(CP4.ApriComunicazione(Strumento.Porta))
            Assert.False(CP4.LeggiConfigurazione())
            CP4.ChiudiComunicazione()
        End Using
    End Sub
End Class
