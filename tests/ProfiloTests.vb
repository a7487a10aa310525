' Checks CP4profilo with no instrument: a save and load round trip, False for paths that cannot be
' read or written, the FProfilo1 dialog's OK and Cancel, and the assembler export in its two
' layouts. Every test writes into its own temporary folder and builds its data from
' ProfiloDiProva. The assembly attribute below stops xUnit from running test collections in
' parallel anywhere in the test assembly, so this class, the window tests and the instrument tests
' never run at once.
Imports System.IO
Imports InputType = CheckPoint4setup.CP4profilo.InputType
Imports OutputType = CheckPoint4setup.CP4profilo.OutputType

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The profile jobs that need no instrument: open and save, edit, and the assembler export.
''' </summary>
Public Class ProfiloTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh folder; the N format
    ''' gives 32 hex digits with no dashes.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "cp4tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Cartella)
    End Sub

    ''' <summary>
    ''' Sets a few scattered entries and leaves the rest at their defaults, so a load has to restore
    ''' both the set values and the untouched ones, such as output 0 reading OUT_NC.
    ''' </summary>
    Private Shared Function ProfiloDiProva() As CP4profilo
        Dim Profilo As New CP4profilo
        Profilo.Lingua = 1
        Profilo.FunzioneInput(0) = InputType.IN_RESET
        Profilo.FunzioneInput(7) = InputType.IN_BARRIERA
        Profilo.IndiceInput(2) = 5
        Profilo.FunzioneOutput(1) = OutputType.OUT_RED
        Profilo.FunzioneOutput(6) = OutputType.OUT_SETPOINT3
        Return Profilo
    End Function

    <Fact>
    Public Sub SaveThenOpenGivesBackTheProfile()
        Dim Nome As String = Path.Combine(Cartella, "press.cp4setup")
        Assert.True(ProfiloDiProva().SalvaFile(Nome))

        Dim Letto As New CP4profilo
        Assert.True(Letto.CaricaFile(Nome))
        Assert.Equal(1, Letto.Lingua)
        Assert.Equal(InputType.IN_RESET, Letto.FunzioneInput(0))
        Assert.Equal(InputType.IN_BARRIERA, Letto.FunzioneInput(7))
        Assert.Equal(5, Letto.IndiceInput(2))
        Assert.Equal(OutputType.OUT_RED, Letto.FunzioneOutput(1))
        Assert.Equal(OutputType.OUT_SETPOINT3, Letto.FunzioneOutput(6))
        Assert.Equal(OutputType.OUT_NC, Letto.FunzioneOutput(0))
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeReadOrWrittenGivesFalse()
        ' The folder itself is not a readable file, and a path under a subfolder that does not
        ' exist can be neither opened nor created; each case must come back False instead of
        ' throwing.
        Assert.False(New CP4profilo().CaricaFile(Cartella))
        Assert.False(New CP4profilo().CaricaFile(Path.Combine(Cartella, "no folder", "x.cp4setup")))
        Assert.False(New CP4profilo().SalvaFile(Path.Combine(Cartella, "no folder", "x.cp4setup")))
    End Sub

    <Fact>
    Public Sub EditDialogShowsTheProfileAndOkWritesTheChoicesBack()
        Dim Profilo As CP4profilo = ProfiloDiProva()
        Using Dialogo As New FProfilo1 With {.Profilo = Profilo}
            Dialogo.Show()
            Assert.Equal("Italiano", Dialogo.lstLingua.SelectedItem)
            Assert.Equal("Reset rejected", Dialogo.FunIn00.SelectedItem)
            Assert.Equal("Barrier", Dialogo.FunIn07.SelectedItem)
            Assert.Equal("Red light", Dialogo.FunOut01.SelectedItem)
            Assert.Equal("Set point 2", Dialogo.FunOut06.SelectedItem)

            ' The dialog edits the object it was given: after OK the new language, input 3 and
            ' output 7 are found in Profilo itself, while the untouched input 0 keeps IN_RESET.
            Dialogo.lstLingua.SelectedIndex = 0
            Dialogo.FunIn03.SelectedItem = "Enable"
            Dialogo.FunOut07.SelectedItem = "Beeper"
            Dialogo.cmdOK.PerformClick()
            Assert.Equal(DialogResult.OK, Dialogo.DialogResult)
        End Using
        Assert.Equal(0, Profilo.Lingua)
        Assert.Equal(InputType.IN_ENABLE, Profilo.FunzioneInput(3))
        Assert.Equal(InputType.IN_RESET, Profilo.FunzioneInput(0))
        Assert.Equal(OutputType.OUT_BEEPER, Profilo.FunzioneOutput(7))
    End Sub

    <Fact>
    Public Sub EditDialogCancelLeavesTheProfileAsItWas()
        Dim Profilo As CP4profilo = ProfiloDiProva()
        Using Dialogo As New FProfilo1 With {.Profilo = Profilo}
            Dialogo.Show()
            ' The same kind of edits as above, but Cancel must leave Lingua and input 0 as
            ' ProfiloDiProva set them.
            Dialogo.lstLingua.SelectedIndex = 0
            Dialogo.FunIn00.SelectedItem = "Enable"
            Dialogo.cmdCancel.PerformClick()
            Assert.Equal(DialogResult.Cancel, Dialogo.DialogResult)
        End Using
        Assert.Equal(1, Profilo.Lingua)
        Assert.Equal(InputType.IN_RESET, Profilo.FunzioneInput(0))
    End Sub

    ''' <summary>
    ''' FMain's two layouts: No gives 8 inputs, 8 outputs, version 4; Yes gives 8, 4, version 3.
    ''' </summary>
    <Fact>
    Public Sub AssemblerFileNamesTheProfileFunctionsInBothLayouts()
        Dim Nuovo As String = Path.Combine(Cartella, "new.asm")
        Dim Vecchio As String = Path.Combine(Cartella, "old.asm")
        Assert.True(ProfiloDiProva().CreaFileAsm(Nuovo, 8, 8, 4))
        Assert.True(ProfiloDiProva().CreaFileAsm(Vecchio, 8, 4, 3))

        ' Layout 4 writes no datiInp line. Layout 3 adds one from IndiceInput, so index 2 set to 5
        ' gives 0,0,5,0,0,0,0,0, and its tipoOut line holds only four outputs, which leaves out
        ' OUT_SETPOINT3 at index 6. The ptConfig label is padded to 20 characters, and 14 is the
        ' length of Configurazione.
        Dim Righe As String() = File.ReadAllLines(Nuovo)
        Assert.Contains(vbTab & "DB" & vbTab & "IN_RESET,IN_NC,IN_NC,IN_NC,IN_NC,IN_NC,IN_NC,IN_BARRIERA" & vbTab & "; tipoInp", Righe)
        Assert.Contains(vbTab & "DB" & vbTab & "OUT_NC,OUT_RED,OUT_NC,OUT_NC,OUT_NC,OUT_NC,OUT_SETPOINT3,OUT_NC" & vbTab & "; tipoOut", Righe)
        Assert.DoesNotContain(Righe, Function(r) r.EndsWith("; datiInp"))
        Assert.Contains("ptConfig            " & vbTab & "DB" & vbTab & "14,""Configurazione""", Righe)

        Righe = File.ReadAllLines(Vecchio)
        Assert.Contains(vbTab & "DB" & vbTab & "IN_RESET,IN_NC,IN_NC,IN_NC,IN_NC,IN_NC,IN_NC,IN_BARRIERA" & vbTab & "; tipoInp", Righe)
        Assert.Contains(vbTab & "DB" & vbTab & "0,0,5,0,0,0,0,0" & vbTab & "; datiInp", Righe)
        Assert.Contains(vbTab & "DB" & vbTab & "OUT_NC,OUT_RED,OUT_NC,OUT_NC" & vbTab & "; tipoOut", Righe)
    End Sub
End Class
