Imports System.IO
Imports ErrCode = CheckPoint4setup.CCheckPoint4updater.ErrCode

''' <summary>
''' The firmware update as FMain runs it: ResetCPU(34,167) through CCheckPoint4, then
''' CCheckPoint4updater.UpdateFirmware on the same port, with the stand-in's boot mode.
''' </summary>
Public Class FirmwareTests
    Private ReadOnly Errori As New List(Of ErrCode)
    Private ReadOnly Eventi As New List(Of String)
    Private WithEvents Updater As New CCheckPoint4updater

    Private Sub Updater_Errore(Codice As ErrCode) Handles Updater.Errore
        Errori.Add(Codice)
    End Sub

    Private Sub Updater_StartTransfer(Size As Integer) Handles Updater.StartTransfer
        Eventi.Add("start")
    End Sub

    Private Sub Updater_UpdateTransfer(Trasfered As Integer, ByRef Annulla As Boolean) Handles Updater.UpdateTransfer
        If Not Eventi.Contains("update") Then Eventi.Add("update")
    End Sub

    Private Sub Updater_EndTransfer(Eseguito As Boolean) Handles Updater.EndTransfer
        Eventi.Add("end " & Eseguito)
    End Sub

    ''' <summary>
    ''' A firmware file with CR LF line ends; each line's length is one that Decodifica passes
    ''' unchanged.
    ''' </summary>
    Private Shared Function FileFirmware(Intestazione As String, ParamArray Righe() As String) As String
        Dim Nome As String = Path.Combine(Path.GetTempPath(), "cp4fw-" & Guid.NewGuid().ToString("N") & ".atm")
        File.WriteAllText(Nome, Intestazione & vbCrLf & String.Join(vbCrLf, Righe) & vbCrLf)
        Return Nome
    End Function

    Private Shared Sub Reset(Strumento As Instrumento)
        Dim CP4 As CCheckPoint4 = Strumento.Collega()
        CP4.ResetCPU(34, 167)
        CP4.ChiudiComunicazione()
    End Sub

    <Fact>
    Public Sub UpdateWritesTheFileIntoTheInstrument()
        ' The whole 2048 bank, as in a memory file, then part of the bank at 2112.
        Dim Righe As New List(Of String)
        For Indirizzo = 2048 To 2110 Step 2
            Righe.Add(Indirizzo & ":" & (Indirizzo Mod 90 + 10) & ":" & (Indirizzo Mod 77 + 20))
        Next
        Righe.AddRange({"2112:85:99", "2114:12:55"})
        Using Strumento As New Instrumento("/dev/ttyUSB97", "--boot 0x8E")
            Reset(Strumento)
            Assert.True(Strumento.Attendi("reset into boot mode"))
            Assert.True(Updater.UpdateFirmware(Strumento.Porta, FileFirmware("1E", Righe.ToArray())))
            Assert.Empty(Errori)
            Assert.Equal({"start", "update", "end True"}, Eventi)
            Assert.True(Strumento.Attendi("firmware written"))
            For Each Riga In Righe
                Assert.Contains(Riga, Strumento.Righe)
            Next
            Assert.Contains("2116:255:255", Strumento.Righe)
        End Using
    End Sub

    ''' <summary>
    ''' A file that holds only the start of the 2048 bank, with a blank line in it: the rest of the
    ''' bank is padded with &amp;HFF words in the second pass, which must end.
    ''' </summary>
    <Fact>
    Public Sub UpdatePadsAPartFirstBankAndSkipsABlankLine()
        Dim Nome As String = FileFirmware("1E", "2048:78:66", "", "2050:80:68", "2112:85:99")
        Using Strumento As New Instrumento("/dev/ttyUSB88", "--boot 0x8E")
            Reset(Strumento)
            Dim Aggiornamento = Task.Run(Function() Updater.UpdateFirmware(Strumento.Porta, Nome))
            Assert.True(Aggiornamento.Wait(60000))
            Assert.True(Aggiornamento.Result)
            Assert.True(Strumento.Attendi("firmware written"))
            For Each Riga In {"2048:78:66", "2050:80:68", "2052:255:255", "2110:255:255", "2112:85:99"}
                Assert.Contains(Riga, Strumento.Righe)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UpdateFailsOnAnInstrumentNotInBootModeOrAFileOfAnotherVersion()
        Dim Nome As String = FileFirmware("11", "2112:85:99")
        Using Strumento As New Instrumento("/dev/ttyUSB98", "--boot 0x94")
            Assert.False(Updater.UpdateFirmware(Strumento.Porta, Nome))
            Assert.Equal(ErrCode.ERRNOANSW, Assert.Single(Errori))

            Errori.Clear()
            Reset(Strumento)
            Assert.False(Updater.UpdateFirmware(Strumento.Porta, Nome))
            Assert.Equal(ErrCode.WRONGFILE, Assert.Single(Errori))
            Assert.Equal("end False", Eventi.Last())
        End Using
    End Sub
End Class
