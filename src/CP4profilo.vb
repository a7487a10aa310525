Option Explicit On
Imports CheckPoint4setup.CP4profilo

''' <summary>
''' Holds one press-controller profile: the function and index given to each of eight inputs and
''' eight outputs, plus the display language. CreaMenu derives the three display menus from that
''' state, and CreaTesto fills the text table for the chosen language. CompilaBuffer packs both
''' into memBuffer, which Invia uploads before sending the input and output settings. CreaFileAsm
''' writes the same tables as assembler source. Salva and Carica move the state to and from a
''' profile file. CreaMenu can rewrite input functions, so the state after an upload or export can
''' differ from what was loaded.
''' </summary>
Public Class CP4profilo
    ''' <summary>
    ''' One display row, split into a left half and a right half. Each half pairs a line type with a
    ''' number whose meaning depends on that type: a textName index for text types, a Valori id for
    ''' value types, or an idMenu number for SubMenu. Cmd and PW share one byte on the device.
    ''' </summary>
    Private Structure DatiLineaMenu
        Dim TipoLinea1 As TipoLinea
        Dim Testo1 As Integer
        Dim TipoLinea2 As TipoLinea
        Dim Testo2 As Integer
        Dim Cmd As ComandiMenu
        Dim PW As Password
    End Structure
    ''' <summary>
    ''' Only the first nVoci entries of Voce are packed or exported, so Voce may be longer than the
    ''' menu.
    ''' </summary>
    Private Structure DatiMenu
        Dim nVoci As Integer
        Dim Voce() As DatiLineaMenu
    End Structure
    ''' <summary>
    ''' Only Txt is written to the device and to the assembler file; its position in Testo must
    ''' match the textName value of the same entry.
    ''' </summary>
    Private Structure DatiTesto
        Dim Nome As String
        Dim Txt As String
    End Structure
    ''' <summary>
    ''' These numeric values are sent by SetupInput and stored in profiles, and CreaFileAsm maps
    ''' each value back to its name by position. They must stay contiguous from 0 in declaration
    ''' order, and renumbering them changes what old profiles mean.
    ''' </summary>
    Public Enum InputType
        IN_NC = 0
        IN_START = 1
        IN_STARTSTOP = 2
        IN_CHECK = 3
        IN_WINDOW = 4
        IN_CALIBRA = 5
        IN_TDC = 6
        IN_BASKET = 7
        IN_RESET = 8
        IN_SELJOB = 9
        IN_ENABLE = 10
        IN_RUN = 11
        IN_PRESENCE = 12
        IN_ENDAVVIC = 13
        IN_ENDPOTENZA = 14
        IN_RIPPOTENZA = 15
        IN_BARRIERA = 16
        IN_FUNGO = 17
        IN_NO_ARIA = 18
    End Enum
    ''' <summary>
    ''' Like InputType, these values are uploaded and saved as numbers, and CreaFileAsm turns them
    ''' into names by position, so they must stay contiguous from 0.
    ''' </summary>
    Public Enum OutputType
        OUT_NC = 0 '// nessun funzione associata
        OUT_OK = 1 'e' arrivato il SetPoint senza picchi eccessivi
        OUT_NOK = 2 'SetPoint raggiunto con picchi eccessivi
        OUT_GOPRESS = 3 'eseguire l'avvicinamento rapido
        OUT_BOOSTER = 4 'abilitazione avanti booster
        OUT_CLOSE_DOOR = 5 'chiusura serbatoio d'aria compressa
        OUT_RED = 6 'led rosso
        OUT_GREEN = 7 'led verde (accende con il segnale verde, resta acceso fino al vuoto se manca consenso)
        OUT_BEEPER = 8 'generatore di allarme sonoro
        OUT_OPEN_DOOR = 9 'lancia apertura serbatoio d'aria compressa
        OUT_STOP = 10 'porta a 0 la pressione idraulica
        OUT_GREENSTOP = 11 'led verde (misura finita, resta acceso fino alla rimozione del segnale)
        OUT_TANK = 12 'uscita con impulso sulla base della durata del lavoro
        OUT_AVVIC = 13 'segnale per bressatura
        OUT_LIBERAAVV = 14 'avvicinamento libero
        OUT_WORKING = 15 'segnale che indica qualsiasi tipo di lavoro
        OUT_SETPOINT1 = 16
        OUT_SETPOINT2 = 17
        OUT_SETPOINT3 = 18
        OUT_SETPOINT4 = 19
    End Enum
    ''' <summary>
    ''' Packed into the low six bits of a row's last byte, so values must stay within 0..63.
    ''' </summary>
    Private Enum ComandiMenu
        Semplice = 0
        Uscita = 1
        SubMenu = 2
        ParametroLavoro = 3
        Azzera = 4
        ContatoreNoSubMenu = 5
        UnitMisura = 6
        Diagnosi = 7
        Esito = 8
        Lavori = 9
        ContaBuoni = 10
        ContaScarti = 11
    End Enum
    ''' <summary>
    ''' Packed into the top two bits of a row's last byte (value times 64), so only 0..3 fit.
    ''' </summary>
    Private Enum Password
        Nessuna = 0
        Parametro = 1
        Configurazione = 2
        Sblocco = 3
    End Enum
    ''' <summary>
    ''' Each row byte holds TipoLinea1 in the high nibble and TipoLinea2 in the low nibble, so
    ''' values must stay within 0..15. The type also decides whether CreaFileAsm prints the partner
    ''' number as a text name, a value name or a plain number.
    ''' </summary>
    Private Enum TipoLinea
        TestoSinistra = 0
        TestoDestra = 1
        ValoreSinistra = 2
        ValoreDestra = 3
        SubMenu = 4
        NomeSetPoint = 5
    End Enum
    ''' <summary>
    ''' Identifiers of the device values shown on value rows. CreaFileAsm prints these names by
    ''' position, so the numbering must stay contiguous from 0.
    ''' </summary>
    Private Enum Valori
        vNomeWork = 0
        vAttuale = 1
        vINOUT = 2
        vPicco = 3
        vCPMmin = 4
        vCPMmax = 5

        vArresto = 6
        vTStop = 7
        vPPmin = 8
        vPPmax = 9
        vCPmin = 10
        vCPmax = 11

        vSP0 = 12
        vSP1 = 13
        vSP2 = 14
        vSP3 = 15

        vNomeSP0 = 16
        vNomeSP1 = 17
        vNomeSP2 = 18
        vNomeSP3 = 19

        vEsito = 20
        vEsitoBreve = 21
        vOffset = 22
        vGain = 23
        vNBuoni = 24
        vNScarti = 25
        vNomeStr = 26
        vVersion = 27
        vDecim = 28
        vUnMis = 29

        vStart = 30
        vHyster = 31
        vNScaPPUp = 32
        vNScaPPDw = 33

        vTPotenza = 34
        vTChiudeOtt = 35
        vTApreOtt = 36
        vTLiberaAvv = 37
        vStato = 38
        vNULL = 39
        vTApreAvv = 40
    End Enum
    ''' <summary>
    ''' Flags worked out by CreaMenu from the assigned functions; each one switches optional rows on
    ''' in the main or configuration menu.
    ''' </summary>
    Private Structure VociMenu
        Dim Arresto As Boolean
        Dim StartValue As Boolean
        Dim SetPoint0 As Boolean
        Dim SetPoint1 As Boolean
        Dim SetPoint2 As Boolean
        Dim SetPoint3 As Boolean
        Dim Esito As Boolean
    End Structure

    ''' <summary>
    ''' One I/O slot: its assigned function and the index sent with it to the device.
    ''' </summary>
    Private Structure datiIngresso
        Dim funzione As InputType
        Dim indice As Integer
    End Structure
    Private Structure datiUscita
        Dim funzione As OutputType
        Dim indice As Integer
    End Structure

    ''' <summary>
    ''' The order here is the order of Menu, of the packed menu table and of the iTabMenu labels.
    ''' SubMenu rows store these numbers to name the menu they open.
    ''' </summary>
    Private Enum idMenu
        Main = 0
        Configurazione = 1
        Diagnosi = 2
    End Enum
    ''' <summary>
    ''' Each value indexes Testo and the packed text table. A new name needs a Testo line in both
    ''' language routines; a missing one leaves Txt as Nothing, which Len treats as 0, so the entry
    ''' goes out as an empty text.
    ''' </summary>
    Private Enum textName
        tNull = 0
        tUscita
        tConfig
        tSubMenu
        tINOUTv1
        tArresto
        tPPminim
        tPPmaxim
        tCPminim
        tCPmaxim
        tTStop
        tSPtrig0
        tSPtrig1
        tSPtrig2
        tSPtrig3
        tPPval
        tCPval
        tCPvalmin
        tCPvalmax
        tTestInOut
        tBuono
        tCausa0
        tCausa1
        tCausa2
        tCausa3
        tCausa4
        tCausa5
        tCausa6
        tCausa7
        tBuonoB
        tCausaB0
        tCausaB1
        tCausaB2
        tCausaB3
        tCausaB4
        tCausaB5
        tCausaB6
        tCausaB7
        tConfermi
        tVersion
        tDecimali
        tUnitMis
        tPassword
        tEditLav
        tNBuoni
        tNScarti
        tWFineMis
        tMancaPz
        tEsito
        tVStart
        tPowerOff
        tHyster
        tXXXErrMenu
        tOffset
        tGain
        tErrMem
        tLavoro
        tAzzera
        tNScartiPPUp
        tNScartiPPDw
        tAzzero
        tNTotale
        tTPotenza
        tTChiudeOtt
        tTApreOtt
        tTLiberaAvv
        tTApreAvv
        tStsFungo
        tStsBarrier
        tStsPronta
        tStsPushed
        tStsApproach
        tStsBooster
        tStsRetBooster
        tStsReturn
        tStsNoAir
        tStsAttNoTDC
        tStsNoSwitch
        tStsDisabled
        tINOUTv2
    End Enum
    ''' <summary>
    ''' One slot per idMenu member (three), so a new menu id automatically gets a slot here.
    ''' </summary>
    Private Menu(System.Enum.GetNames(GetType(idMenu)).Length - 1) As DatiMenu
    ''' <summary>
    ''' Sized from the textName member count (80 entries, indices 0..79), matching the assignments
    ''' in SetTestoInglese and SetTestoItaliano.
    ''' </summary>
    Private Testo(System.Enum.GetNames(GetType(textName)).Length - 1) As DatiTesto
    ''' <summary>
    ''' Image built by CompilaBuffer: a four-byte header of two offset words, then the menu table,
    ''' then the text table.
    ''' </summary>
    Dim memBuffer() As Byte = New Byte() {}
    Const strcfgCON_VARRESTO = 1
    ''' <summary>
    ''' Eight slots (upper bound 7). Invia, CreaMenu and CreaFileAsm index them up to the device
    ''' counts, so those counts must not exceed 8.
    ''' </summary>
    Dim _ingresso(7) As datiIngresso
    Dim _uscita(7) As datiUscita
    ''' <summary>
    ''' Sent by Invia through SetupOptions and printed as the strcfg word by CreaFileAsm.
    ''' </summary>
    Dim _strCfg As UInt16
    Dim bufferSize As Integer

    ''' <summary>
    ''' Uploads the profile in a fixed order: the menu and text image, then options, each input,
    ''' each output, and last WriteConfigurazione. Each step runs only if all earlier ones returned
    ''' True. The first False skips everything after it and is returned.
    ''' </summary>
    Public Function Invia(CP4 As CCheckPoint4) As Boolean
        Dim risultato As Boolean = True

        ' The device's input and output counts limit which slots shape the menus. Estensioni is
        ' passed as the version id, which picks the diagnostic text in CreaMenu.
        risultato = CompilaBuffer(CP4.InputCount, CP4.OutputCount, CP4.Estensioni)
        ' CompilaBuffer returns True whenever it completes, so this upload is the first step that
        ' can actually report failure.
        If risultato Then risultato = CP4.WriteMenuTextMemory(memBuffer, memBuffer.Length)
        If risultato Then
            risultato = CP4.SetupOptions(_strCfg)

            If risultato Then
                ' Only the first InputCount slots are sent; if the loop stops early, slots after
                ' the failing one are not sent.
                For I = 0 To CP4.InputCount - 1
                    risultato = CP4.SetupInput(I, _ingresso(I).funzione, _ingresso(I).indice)
                    If risultato = False Then
                        Exit For
                    End If
                Next I
            End If

            If risultato Then
                For I = 0 To CP4.OutputCount - 1
                    risultato = CP4.SetupOutput(I, _uscita(I).funzione, _uscita(I).indice)
                    If risultato = False Then
                        Exit For
                    End If
                Next I
            End If

            If risultato Then
                risultato = CP4.WriteConfigurazione
            End If
        End If


        Return risultato
    End Function


    ''' <summary>
    ''' Opens the profile file, writes everything under the SETUP key through Salva, then closes and
    ''' saves it. Success is judged first by reading OpenFile back after setting it, then by Salvato
    ''' after the save.
    ''' </summary>
    Public Function SalvaFile(NomeFile As String) As Boolean
        Dim test As Boolean
        Dim file As New CIniFile
        file.File = NomeFile
        file.OpenFile = True
        test = file.OpenFile
        If test Then
            file.chiave = "SETUP"
            Salva(file)
            file.OpenFile = False
            file.Salva()
            test = file.Salvato
        End If
        Return test
    End Function
    ''' <summary>
    ''' Writes one Target/Value pair per item: Language, then InputType0..7 and InputIndex0..7, then
    ''' OutputType0..7 and OutputIndex0..7. All eight slots are always written, whatever the device
    ''' count. Carica reads the same names, so they must stay in step.
    ''' </summary>
    Public Sub Salva(xFile As CIniFile)
        xFile.Target = "Language"
        xFile.Value = Lingua

        For I = 0 To 7
            xFile.Target = "InputType" & I
            xFile.Value = _ingresso(I).funzione

            xFile.Target = "InputIndex" & I
            xFile.Value = _ingresso(I).indice
        Next

        For I = 0 To 7
            xFile.Target = "OutputType" & I
            xFile.Value = _uscita(I).funzione

            xFile.Target = "OutputIndex" & I
            xFile.Value = _uscita(I).indice
        Next
    End Sub
    ''' <summary>
    ''' Mirror of SalvaFile. It opens the file, selects SETUP and lets Carica read the values, and
    ''' the result is False only when the file does not open.
    ''' </summary>
    Public Function CaricaFile(NomeFile As String) As Boolean
        Dim test As Boolean
        Dim file As New CIniFile
        file.File = NomeFile
        file.OpenFile = True
        test = file.OpenFile
        If test Then
            file.chiave = "SETUP"
            test = Carica(file)
            file.OpenFile = False
        End If
        Return test
    End Function

    ''' <summary>
    ''' Reads each key written by Salva as an integer and stores it straight into the enum fields
    ''' without checking the range. It always returns True.
    ''' </summary>
    Public Function Carica(xFile As CIniFile) As Boolean
        xFile.Target = "Language"
        Lingua = xFile.ValInteger


        For I = 0 To 7
            xFile.Target = "InputType" & I
            _ingresso(I).funzione = xFile.ValInteger

            xFile.Target = "InputIndex" & I
            _ingresso(I).indice = xFile.ValInteger
        Next

        For I = 0 To 7
            xFile.Target = "OutputType" & I
            _uscita(I).funzione = xFile.ValInteger

            xFile.Target = "OutputIndex" & I
            _uscita(I).indice = xFile.ValInteger
        Next
        Return True
    End Function

    ''' <summary>
    ''' A new array already starts zeroed, which equals IN_NC/OUT_NC with index 0. Outputs 4..7 are
    ''' therefore unassigned too, even though the loop only sets 0..3.
    ''' </summary>
    Public Sub New()
        Dim I As Integer
        For I = 0 To 7
            _ingresso(I).funzione = InputType.IN_NC
            _ingresso(I).indice = 0
        Next I
        For I = 0 To 3
            _uscita(I).funzione = OutputType.OUT_NC
            _uscita(I).indice = 0
        Next I
    End Sub
    ''' <summary>
    ''' Default property, so profilo(i) reads or sets the function of input i; i must be 0..7.
    ''' </summary>
    Default Public Property FunzioneInput(Indice As Integer) As InputType
        Set(value As InputType)
            _ingresso(Indice).funzione = value
        End Set
        Get
            Return _ingresso(Indice).funzione
        End Get
    End Property
    ''' <summary>
    ''' Index sent alongside input i's function to SetupInput and stored as InputIndex i.
    ''' </summary>
    Public Property IndiceInput(Indice As Integer) As Integer
        Set(value As Integer)
            _ingresso(Indice).indice = value
        End Set
        Get
            Return _ingresso(Indice).indice
        End Get
    End Property
    Public Property FunzioneOutput(Indice As Integer) As OutputType
        Set(value As OutputType)
            _uscita(Indice).funzione = value
        End Set
        Get
            Return _uscita(Indice).funzione
        End Get
    End Property


    ''' <summary>
    ''' Builds memBuffer by calling RiempiBufferMenu, which also rebuilds the menus, then
    ''' RiempiBufferTesto. It writes the two header words and copies the menu bytes and then the
    ''' text bytes behind them. The header uses the same pCfgText/pCfgMenu layout that CreaFileAsm
    ''' writes.
    ''' </summary>
    Private Function CompilaBuffer(TotInput As Byte,
                     TotOutput As Byte,
                     IDversione As Integer) As Boolean


        Dim buffText() As Byte = New Byte() {}
        Dim buffMenu() As Byte = New Byte() {}
        Dim TotMenuBytes As Integer
        Dim TexBytes As Integer
        Dim getI As Integer
        Dim TestoSize As Integer = 4
        Dim Offset() As Byte

        TotMenuBytes = RiempiBufferMenu(buffMenu, TotInput, TotOutput, IDversione)
        TexBytes = RiempiBufferTesto(buffText)
        ' ReDim takes an upper bound, so the array gets one byte more than the header, menus and
        ' texts need.
        ReDim memBuffer(TotMenuBytes + TexBytes + TestoSize)

        Dim datPTR As Integer = 0
        ' First word: distance from byte 0 to the first text byte. With 100 menu bytes it holds
        ' 104, because texts start after the 4-byte header and the menus.
        Offset = BitConverter.GetBytes(TotMenuBytes - datPTR + TestoSize)
        memBuffer(datPTR + 0) = Offset(0)
        memBuffer(datPTR + 1) = Offset(1)
        datPTR += 2
        ' Second word, at byte 2: distance from itself to the menu table at byte 4, so with datPTR
        ' at 2 it always holds 2.
        Offset = BitConverter.GetBytes(TestoSize - datPTR)
        memBuffer(datPTR + 0) = Offset(0)
        memBuffer(datPTR + 1) = Offset(1)
        datPTR += 2

        ' Only TotMenuBytes and TexBytes bytes are copied; the spare capacity of the work buffers
        ' is dropped.
        For getI = 0 To TotMenuBytes - 1
            memBuffer(datPTR) = buffMenu(getI)
            datPTR += 1
        Next

        For getI = 0 To TexBytes - 1
            memBuffer(datPTR) = buffText(getI)
            datPTR += 1
        Next

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the menus, then writes a table of 2-byte offsets, one per menu, followed by each
    ''' menu's bytes. A menu is a count byte, a zero byte and four bytes per row. Returns the total
    ''' length used.
    ''' </summary>
    Private Function RiempiBufferMenu(ByRef Buffer() As Byte,
                                      TotInput As Byte,
                                      TotOutput As Byte,
                                      IDversione As Integer) As Integer
        Dim Offset() As Byte
        Dim getI As Integer
        Dim nm As Integer
        Dim nv As Integer
        Dim p As Integer

        CreaMenu(TotInput, TotOutput, IDversione)

        ' Fixed capacity of 3*100+1 bytes. The offset table and every menu (2 + 4*nVoci bytes
        ' each) must fit, or the writes run out of range.
        ReDim Buffer(Menu.GetLength(0) * 100)
        getI = 0
        nm = 0
        ' nm walks the offset table while nv walks the menu data, which starts right after the
        ' table (6 bytes for three menus).
        nv = nm + Menu.GetLength(0) * 2
        For p = 0 To Menu.GetLength(0) - 1
            ' Each offset is relative to its own word. With 9 main rows, word 0 holds 6, main
            ' takes bytes 6..43, and word 2 holds 44-2=42 for Configurazione.
            Offset = BitConverter.GetBytes(nv - nm)
            Buffer(nm + 0) = Offset(0)
            Buffer(nm + 1) = Offset(1)

            ' The Integer is narrowed to a byte here, so a menu must have at most 255 rows.
            Buffer(nv) = Menu(p).nVoci
            nv += 1

            Buffer(nv) = 0
            nv += 1

            For getI = 0 To Menu(p).nVoci - 1
                ' Example: a text left and value right row gives 0*16+3 = 0x03; the Configurazione
                ' submenu row gives 0*16+4 = 0x04.
                Buffer(nv) = Menu(p).Voce(getI).TipoLinea1 * 16 + Menu(p).Voce(getI).TipoLinea2
                nv += 1

                Buffer(nv) = Menu(p).Voce(getI).Testo1
                nv += 1


                Buffer(nv) = Menu(p).Voce(getI).Testo2
                nv += 1

                ' Example: PW Parametro (1) with Cmd ParametroLavoro (3) gives 1*64+3 = 67 = 0x43.
                Buffer(nv) = Menu(p).Voce(getI).PW * 64 + Menu(p).Voce(getI).Cmd
                nv += 1
            Next

            nm += 2
        Next

        ' nv now points just past the last menu byte, so it equals the length used from byte 0.
        Return nv
    End Function
    ''' <summary>
    ''' Fills the text table for the current language: a 2-byte offset per entry, then each entry as
    ''' a length byte followed by its character codes, with every entry starting on an even offset.
    ''' Returns the length used.
    ''' </summary>
    Private Function RiempiBufferTesto(ByRef Buffer() As Byte) As Integer
        Dim Offset() As Byte
        Dim getI As Integer
        Dim nm As Integer
        Dim nv As Integer
        Dim p As Integer

        CreaTesto()

        ' Fixed capacity of 80*20+1 bytes. The 160-byte offset table plus all texts, length bytes
        ' and padding must fit, which averages under 18 characters per text.
        ReDim Buffer(Testo.GetLength(0) * 20)
        getI = 0
        nm = 0
        ' Text data begins right after the offset table; with 80 entries that is byte 160.
        nv = nm + Testo.GetLength(0) * 2
        For p = 0 To Testo.GetLength(0) - 1
            Offset = BitConverter.GetBytes(nv - nm)
            Buffer(nm + 0) = Offset(0)
            Buffer(nm + 1) = Offset(1)
            ' A text longer than 255 characters cannot be encoded in this length byte.
            Buffer(nv) = Len(Testo(p).Txt)
            nv += 1

            For getI = 0 To Len(Testo(p).Txt) - 1
                ' Asc gives the code in the system ANSI code page, so the Italian texts use
                ' apostrophes rather than accented letters.
                Buffer(nv) = Asc(Testo(p).Txt(getI))
                nv += 1
            Next
            ' Worked through: the empty text 0 sits at 160 and moves nv to 161, which rounds up to
            ' 162. "Exit" then has its offset word at 2 holding 160, its length at 162, its
            ' characters at 163..166, and the next entry starting at 168.
            If (nv And &H1) <> 0 Then nv += 1
            nm += 2
        Next

        Return nv
    End Function
    ''' <summary>
    ''' Sets option flags from the functions of the first TotInput inputs and TotOutput outputs, and
    ''' may rewrite input functions. It then rebuilds Main, Diagnosi and Configurazione from
    ''' scratch, because ReDim drops the previous rows. Both the upload and the assembler export
    ''' call it, so they always reflect the current assignments.
    ''' </summary>
    Private Sub CreaMenu(TotInput As Byte,
                     TotOutput As Byte,
                     IDVersione As Integer)
        Dim ContatoriPresenti As Boolean = True
        Dim VociOpzionali As VociMenu

        ' The start value row is on by default, is removed by any input that starts the cycle, and
        ' is restored by a booster output.
        VociOpzionali.StartValue = True
        VociOpzionali.Arresto = False
        VociOpzionali.SetPoint0 = False
        VociOpzionali.SetPoint1 = False
        VociOpzionali.SetPoint2 = False
        VociOpzionali.SetPoint3 = False
        VociOpzionali.Esito = False


        ' Any IN_STARTSTOP input marks the profile as one without counters.
        For I = 0 To TotInput - 1
            If _ingresso(I).funzione = InputType.IN_START Then
                VociOpzionali.StartValue = False
            End If
            If _ingresso(I).funzione = InputType.IN_STARTSTOP Then
                VociOpzionali.StartValue = False
                ContatoriPresenti = False
            End If
            If _ingresso(I).funzione = InputType.IN_RUN Then
                VociOpzionali.StartValue = False
            End If
        Next I
        ' Outputs are scanned after inputs, so OUT_BOOSTER turns StartValue back on even if a
        ' start input turned it off. Any result-type output enables the result rows, and
        ' OUT_SETPOINT1..4 enable set points 0..3.
        For I = 0 To TotOutput - 1
            If _uscita(I).funzione = OutputType.OUT_GREEN Then
                VociOpzionali.Esito = True
            End If
            If _uscita(I).funzione = OutputType.OUT_GREENSTOP Then
                VociOpzionali.Esito = True
                ContatoriPresenti = False
            End If
            If _uscita(I).funzione = OutputType.OUT_NOK Then
                VociOpzionali.Esito = True
            End If
            If _uscita(I).funzione = OutputType.OUT_OK Then
                VociOpzionali.Esito = True
            End If
            If _uscita(I).funzione = OutputType.OUT_RED Then
                VociOpzionali.Esito = True
            End If
            If _uscita(I).funzione = OutputType.OUT_STOP Then
                VociOpzionali.Arresto = True
                ContatoriPresenti = False
            End If
            If _uscita(I).funzione = OutputType.OUT_GOPRESS Then 'solo se viene usato un arresto idraulico
                VociOpzionali.Arresto = True
                ContatoriPresenti = False
            End If
            If _uscita(I).funzione = OutputType.OUT_SETPOINT1 Then
                VociOpzionali.SetPoint0 = True
            End If
            If _uscita(I).funzione = OutputType.OUT_SETPOINT2 Then
                VociOpzionali.SetPoint1 = True
            End If
            If _uscita(I).funzione = OutputType.OUT_SETPOINT3 Then
                VociOpzionali.SetPoint2 = True
            End If
            If _uscita(I).funzione = OutputType.OUT_SETPOINT4 Then
                VociOpzionali.SetPoint3 = True
            End If
            If _uscita(I).funzione = OutputType.OUT_BOOSTER Then
                VociOpzionali.StartValue = True
            End If
        Next I
        ' When no input is IN_STARTSTOP and no output is GREENSTOP, STOP or GOPRESS, IN_START and
        ' IN_RUN inputs become IN_STARTSTOP in the profile itself. Invia, Salva and the export
        ' then use the new function. A second run finds IN_STARTSTOP and changes nothing, and no
        ' rows depend on this flag, so the menus come out the same.
        If ContatoriPresenti Then 'modifica mnemonico con/senza contatori
            For I = 0 To TotInput - 1
                If _ingresso(I).funzione = InputType.IN_START Or _ingresso(I).funzione = InputType.IN_RUN Then _ingresso(I).funzione = InputType.IN_STARTSTOP
            Next I
        End If

        Dim idm As idMenu
        Dim nv As Integer

        idm = idMenu.Main
        ' Room for 21 rows; the most Main can get is 6 result rows, 1 stop row, 4 set points,
        ' Configurazione and Exit, that is 13.
        ReDim Menu(idm).Voce(20)
        nv = 0

        ' With a result output the peak value comes first. Without one, the same row is added
        ' after the set points further down, so it appears exactly once either way.
        If VociOpzionali.Esito Then
            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tPPval
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vPicco
            Menu(idm).Voce(nv).Cmd = ComandiMenu.Semplice
            Menu(idm).Voce(nv).PW = Password.Nessuna
            nv += 1
        End If

        If VociOpzionali.Esito Then
            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tEsito
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vEsito
            Menu(idm).Voce(nv).Cmd = ComandiMenu.Esito 'se esiste solo per comunicazioni seriali
            Menu(idm).Voce(nv).PW = Password.Nessuna
            nv += 1

            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tNBuoni
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vNBuoni
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ContatoreNoSubMenu
            Menu(idm).Voce(nv).PW = Password.Nessuna
            nv += 1

            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tNScarti
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vNScarti
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ContatoreNoSubMenu
            Menu(idm).Voce(nv).PW = Password.Nessuna
            nv += 1

            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tPPminim
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vPPmin
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
            Menu(idm).Voce(nv).PW = Password.Parametro
            nv += 1

            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tPPmaxim
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vPPmax
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
            Menu(idm).Voce(nv).PW = Password.Parametro
            nv += 1
        End If

        If VociOpzionali.Arresto Then
            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tArresto
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vArresto
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
            Menu(idm).Voce(nv).PW = Password.Parametro
            nv += 1
        End If

        ' AddVociSetPoint writes from slot nv on and returns how many rows it added, so nv stays
        ' the next free slot.
        nv += AddVociSetPoint(VociOpzionali, idm, nv)


        ' Example: outputs OUT_OK and OUT_SETPOINT1 give six result rows, one set point row,
        ' Configurazione and Exit, nine rows in all. With no such outputs Main has just the peak
        ' value, Configurazione and Exit.
        If Not VociOpzionali.Esito Then
            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tPPval
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vPicco
            Menu(idm).Voce(nv).Cmd = ComandiMenu.Semplice
            Menu(idm).Voce(nv).PW = Password.Nessuna
            nv += 1
        End If

        ' The right half of a submenu row holds the idMenu number of the menu it opens, here 1.
        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tConfig
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.SubMenu
        Menu(idm).Voce(nv).Testo2 = idMenu.Configurazione
        Menu(idm).Voce(nv).Cmd = ComandiMenu.SubMenu
        Menu(idm).Voce(nv).PW = Password.Nessuna
        nv += 1

        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tUscita
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo2 = textName.tNull
        Menu(idm).Voce(nv).Cmd = ComandiMenu.Uscita
        Menu(idm).Voce(nv).PW = Password.Nessuna
        nv += 1

        ' nVoci is what the packer and the exporter use; slots beyond it are ignored.
        Menu(idm).nVoci = nv

        ' The diagnostic menu has a single row, reached from the Test inputs/outputs row of
        ' Configurazione.
        idm = idMenu.Diagnosi
        ReDim Menu(idm).Voce(0)
        nv = 0

        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        ' Version 4 and later use the heading with eight outputs (tINOUTv2); earlier ones use the
        ' heading with four outputs.
        If IDVersione >= 4 Then
            Menu(idm).Voce(nv).Testo1 = textName.tINOUTv2
        Else
            Menu(idm).Voce(nv).Testo1 = textName.tINOUTv1
        End If
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
        Menu(idm).Voce(nv).Testo2 = Valori.vINOUT
        Menu(idm).Voce(nv).Cmd = ComandiMenu.Diagnosi
        Menu(idm).Voce(nv).PW = Password.Nessuna
        nv += 1

        Menu(idm).nVoci = nv

        ' Configurazione is reached from Main and is built last; only its rows from index 0 up to
        ' nVoci are used.
        idm = idMenu.Configurazione
        ReDim Menu(idm).Voce(20)
        nv = 0

        SetVoceMenu(Menu(idm).Voce(nv), TipoLinea.TestoSinistra, textName.tVStart, TipoLinea.ValoreDestra, Valori.vStart, ComandiMenu.ParametroLavoro, Password.Configurazione)

        ' The start value row is added only when StartValue survived the I/O scan, and it needs
        ' the configuration password.
        If VociOpzionali.StartValue Then
            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tVStart
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vStart
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
            Menu(idm).Voce(nv).PW = Password.Configurazione '// da parametro a configurazione
            nv += 1
        End If


        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tTestInOut
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.SubMenu
        Menu(idm).Voce(nv).Testo2 = idMenu.Diagnosi
        Menu(idm).Voce(nv).Cmd = ComandiMenu.SubMenu
        Menu(idm).Voce(nv).PW = Password.Configurazione
        nv += 1

        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tOffset
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
        Menu(idm).Voce(nv).Testo2 = Valori.vOffset
        Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
        Menu(idm).Voce(nv).PW = Password.Configurazione
        nv += 1


        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tGain
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
        Menu(idm).Voce(nv).Testo2 = Valori.vGain
        Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
        Menu(idm).Voce(nv).PW = Password.Configurazione
        nv += 1

        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tDecimali
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
        Menu(idm).Voce(nv).Testo2 = Valori.vDecim
        Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
        Menu(idm).Voce(nv).PW = Password.Configurazione
        nv += 1

        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tUnitMis
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
        Menu(idm).Voce(nv).Testo2 = Valori.vUnMis
        Menu(idm).Voce(nv).Cmd = ComandiMenu.UnitMisura 'disattivato (lavora sempre in kg/cm2)
        Menu(idm).Voce(nv).PW = Password.Configurazione
        nv += 1

        ' Hysteresis is shown whenever a start value or any set point output exists, since those
        ' are the threshold rows it goes with.
        If VociOpzionali.StartValue Or VociOpzionali.SetPoint0 Or VociOpzionali.SetPoint1 Or VociOpzionali.SetPoint2 Or VociOpzionali.SetPoint3 Then
            Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(idm).Voce(nv).Testo1 = textName.tHyster
            Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(idm).Voce(nv).Testo2 = Valori.vHyster
            Menu(idm).Voce(nv).Cmd = ComandiMenu.ParametroLavoro
            Menu(idm).Voce(nv).PW = Password.Configurazione
            nv += 1
        End If

        ' The firmware version row is read-only (Semplice) and needs no password, unlike the other
        ' configuration rows.
        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tVersion
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.ValoreDestra
        Menu(idm).Voce(nv).Testo2 = Valori.vVersion
        Menu(idm).Voce(nv).Cmd = ComandiMenu.Semplice
        Menu(idm).Voce(nv).PW = Password.Nessuna
        nv += 1

        Menu(idm).Voce(nv).TipoLinea1 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo1 = textName.tUscita
        Menu(idm).Voce(nv).TipoLinea2 = TipoLinea.TestoSinistra
        Menu(idm).Voce(nv).Testo2 = textName.tNull
        Menu(idm).Voce(nv).Cmd = ComandiMenu.Uscita
        Menu(idm).Voce(nv).PW = Password.Nessuna
        nv += 1

        Menu(idm).nVoci = nv

    End Sub
    ''' <summary>
    ''' Appends one row for each enabled set point, in order 0..3, into menu nm from slot nv.
    ''' Returns the number of rows added so the caller can advance its counter. Each row shows a
    ''' Valori set point with the parameter password.
    ''' </summary>
    Private Function AddVociSetPoint(VociOpzionali As VociMenu, nm As Integer, nv As Integer) As Integer
        Dim numVoci As Integer = 0

        If VociOpzionali.SetPoint0 Then
            Menu(nm).Voce(nv + numVoci).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(nm).Voce(nv + numVoci).Testo1 = textName.tSPtrig0
            Menu(nm).Voce(nv + numVoci).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(nm).Voce(nv + numVoci).Testo2 = Valori.vSP0
            Menu(nm).Voce(nv + numVoci).Cmd = ComandiMenu.ParametroLavoro
            Menu(nm).Voce(nv + numVoci).PW = Password.Parametro
            numVoci += 1
        End If


        If VociOpzionali.SetPoint1 Then
            Menu(nm).Voce(nv + numVoci).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(nm).Voce(nv + numVoci).Testo1 = textName.tSPtrig1
            Menu(nm).Voce(nv + numVoci).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(nm).Voce(nv + numVoci).Testo2 = Valori.vSP1
            Menu(nm).Voce(nv + numVoci).Cmd = ComandiMenu.ParametroLavoro
            Menu(nm).Voce(nv + numVoci).PW = Password.Parametro
            numVoci += 1
        End If
        If VociOpzionali.SetPoint2 Then
            Menu(nm).Voce(nv + numVoci).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(nm).Voce(nv + numVoci).Testo1 = textName.tSPtrig2
            Menu(nm).Voce(nv + numVoci).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(nm).Voce(nv + numVoci).Testo2 = Valori.vSP2
            Menu(nm).Voce(nv + numVoci).Cmd = ComandiMenu.ParametroLavoro
            Menu(nm).Voce(nv + numVoci).PW = Password.Parametro
            numVoci += 1
        End If
        If VociOpzionali.SetPoint3 Then
            Menu(nm).Voce(nv + numVoci).TipoLinea1 = TipoLinea.TestoSinistra
            Menu(nm).Voce(nv + numVoci).Testo1 = textName.tSPtrig3
            Menu(nm).Voce(nv + numVoci).TipoLinea2 = TipoLinea.ValoreDestra
            Menu(nm).Voce(nv + numVoci).Testo2 = Valori.vSP3
            Menu(nm).Voce(nv + numVoci).Cmd = ComandiMenu.ParametroLavoro
            Menu(nm).Voce(nv + numVoci).PW = Password.Parametro

            SetVoceMenu(Menu(nm).Voce(nv + numVoci), TipoLinea.TestoSinistra, textName.tSPtrig3, TipoLinea.ValoreDestra, Valori.vSP3, ComandiMenu.ParametroLavoro, Password.Parametro)
            numVoci += 1
        End If
        Return numVoci
    End Function
    ''' <summary>
    ''' Fills all six fields of one row. Voce is ByRef, so passing an array element writes straight
    ''' into Menu.
    ''' </summary>
    Private Sub SetVoceMenu(ByRef Voce As DatiLineaMenu,
                      TipoLinea1 As TipoLinea,
                      Testo1 As Integer,
                      TipoLinea2 As TipoLinea,
                      Testo2 As Integer,
                      Comando As ComandiMenu,
                      Password As Password)

        Voce.TipoLinea1 = TipoLinea1
        Voce.Testo1 = Testo1
        Voce.TipoLinea2 = TipoLinea2
        Voce.Testo2 = Testo2
        Voce.Cmd = Comando
        Voce.PW = Password
    End Sub


    ''' <summary>
    ''' 1 selects Italian and any other value English; saved and loaded as the Language key.
    ''' </summary>
    Public Property Lingua As Integer = 0
    ''' <summary>
    ''' Fills Testo for the current language; it runs before every pack and export, so a language
    ''' change takes effect on the next upload.
    ''' </summary>
    Private Sub CreaTesto()
        If Lingua = 1 Then
            SetTestoItaliano()
        Else
            SetTestoInglese()
        End If
    End Sub
    ''' <summary>
    ''' Sets the text of every textName member.
    ''' </summary>
    Private Sub SetTestoInglese()
        Testo(textName.tNull).Txt = ""
        Testo(textName.tUscita).Txt = "Exit"
        Testo(textName.tConfig).Txt = "Configuration"
        Testo(textName.tSubMenu).Txt = ">"
        Testo(textName.tINOUTv1).Txt = "IN:76543210 OUT:3210"
        Testo(textName.tArresto).Txt = "Stop value:"
        Testo(textName.tPPminim).Txt = "Lower limit on peak:"
        Testo(textName.tPPmaxim).Txt = "Upper limit on peak:"
        Testo(textName.tCPminim).Txt = "Lower limit on check"
        Testo(textName.tCPmaxim).Txt = "Upper limit on check"
        Testo(textName.tTStop).Txt = "Stop delay:"
        Testo(textName.tSPtrig0).Txt = "Output 0 value:"
        Testo(textName.tSPtrig1).Txt = "Output 1 value:"
        Testo(textName.tSPtrig2).Txt = "Output 2 value:"
        Testo(textName.tSPtrig3).Txt = "Output 3 value:"
        Testo(textName.tPPval).Txt = "Max value reached:"
        Testo(textName.tCPval).Txt = "Check val. measured:"
        Testo(textName.tCPvalmin).Txt = "Lower check value:"
        Testo(textName.tCPvalmax).Txt = "Upper check value:"
        Testo(textName.tTestInOut).Txt = "Test inputs/outputs"
        Testo(textName.tBuono).Txt = "GOOD PIECE"
        Testo(textName.tCausa0).Txt = "Lower peak"
        Testo(textName.tCausa1).Txt = "Upper peak"
        Testo(textName.tCausa2).Txt = "Lower check"
        Testo(textName.tCausa3).Txt = "Upper check"
        Testo(textName.tCausa4).Txt = "Measure interrupted"
        Testo(textName.tCausa5).Txt = "Measure interrupted"
        Testo(textName.tCausa6).Txt = "Time out"
        Testo(textName.tCausa7).Txt = "Rejected"
        Testo(textName.tBuonoB).Txt = "GOOD"
        Testo(textName.tCausaB0).Txt = "Lower peak"
        Testo(textName.tCausaB1).Txt = "Upper peak"
        Testo(textName.tCausaB2).Txt = "Low check"
        Testo(textName.tCausaB3).Txt = "Upp.check"
        Testo(textName.tCausaB4).Txt = "Interrupt"
        Testo(textName.tCausaB5).Txt = "Interrupt"
        Testo(textName.tCausaB6).Txt = "Time out"
        Testo(textName.tCausaB7).Txt = "Rejected"
        Testo(textName.tConfermi).Txt = "Confirm? NO<  >YES"
        Testo(textName.tVersion).Txt = "Firmware version:"
        Testo(textName.tDecimali).Txt = "Decimals:"
        Testo(textName.tUnitMis).Txt = "Unit of measure:"
        Testo(textName.tPassword).Txt = "Password:"
        Testo(textName.tEditLav).Txt = "Edit work"
        Testo(textName.tNBuoni).Txt = "Good pieces:"
        Testo(textName.tNScarti).Txt = "Rejected pieces:"
        Testo(textName.tWFineMis).Txt = "Wait end of measure"
        Testo(textName.tMancaPz).Txt = "No enable input"
        Testo(textName.tEsito).Txt = "Result:"
        Testo(textName.tVStart).Txt = "Start value:"
        Testo(textName.tPowerOff).Txt = "Low power supply"
        Testo(textName.tHyster).Txt = "Hysteresis:"
        Testo(textName.tXXXErrMenu).Txt = "No menu and text"
        Testo(textName.tOffset).Txt = "Digital offset:"
        Testo(textName.tGain).Txt = "Gain value:"
        Testo(textName.tErrMem).Txt = "Memory error"
        Testo(textName.tLavoro).Txt = "Work"
        Testo(textName.tAzzera).Txt = "Reset conter"
        Testo(textName.tNScartiPPUp).Txt = "Rejected in peak high"
        Testo(textName.tNScartiPPDw).Txt = "Rejected in peak low"
        Testo(textName.tAzzero).Txt = "Reset? NO<  >YES"
        Testo(textName.tNTotale).Txt = "Counter:"
        Testo(textName.tTPotenza).Txt = "Booster delay:"
        Testo(textName.tTChiudeOtt).Txt = "Tank closing time:"
        Testo(textName.tTApreOtt).Txt = "Tank opening delay:"
        Testo(textName.tTLiberaAvv).Txt = "Approach free delay:"
        Testo(textName.tTApreAvv).Txt = "Start-up delay:"
        Testo(textName.tStsFungo).Txt = "Auxiliary off"
        Testo(textName.tStsBarrier).Txt = "Light curtain engaged"
        Testo(textName.tStsPronta).Txt = "Ready"
        Testo(textName.tStsPushed).Txt = "Push simultaneously"
        Testo(textName.tStsApproach).Txt = "Approaching"
        Testo(textName.tStsBooster).Txt = "Booster engaged"
        Testo(textName.tStsRetBooster).Txt = "Booster returning"
        Testo(textName.tStsReturn).Txt = "Press returning"
        Testo(textName.tStsNoAir).Txt = "Air pressure too low"
        Testo(textName.tStsAttNoTDC).Txt = "Stroke limiter busy"
        Testo(textName.tStsNoSwitch).Txt = "Bad sensor position"
        Testo(textName.tStsDisabled).Txt = "No enable"
        Testo(textName.tINOUTv2).Txt = "I76543210  O76543210"
    End Sub
    ''' <summary>
    ''' Sets the same textName members as SetTestoInglese, so the firmware finds the same message at
    ''' the same position in either language.
    ''' </summary>
    Private Sub SetTestoItaliano()
        Testo(textName.tNull).Txt = ""
        Testo(textName.tUscita).Txt = "Uscita"
        Testo(textName.tConfig).Txt = "Configurazione"
        Testo(textName.tSubMenu).Txt = ">"
        Testo(textName.tINOUTv1).Txt = "IN:76543210 OUT:3210"
        Testo(textName.tArresto).Txt = "Valore d'arresto:"
        Testo(textName.tPPminim).Txt = "Limite min picco:"
        Testo(textName.tPPmaxim).Txt = "Limite max picco:"
        Testo(textName.tCPminim).Txt = "Limite min misura:"
        Testo(textName.tCPmaxim).Txt = "Valore max misura:"
        Testo(textName.tTStop).Txt = "Ritardo arresto:"
        Testo(textName.tSPtrig0).Txt = "Valore uscita 0:"
        Testo(textName.tSPtrig1).Txt = "Valore uscita 1:"
        Testo(textName.tSPtrig2).Txt = "Valore uscita 2:"
        Testo(textName.tSPtrig3).Txt = "Valore uscita 3:"
        Testo(textName.tPPval).Txt = "Valore di picco:"
        Testo(textName.tCPval).Txt = "Valore misurato:"
        Testo(textName.tCPvalmin).Txt = "Minimo misurato:"
        Testo(textName.tCPvalmax).Txt = "Massimo misurato:"
        Testo(textName.tTestInOut).Txt = "Test inputs/outputs"
        Testo(textName.tBuono).Txt = "PEZZO BUONO"
        Testo(textName.tCausa0).Txt = "Picco basso"
        Testo(textName.tCausa1).Txt = "Picco alto"
        Testo(textName.tCausa2).Txt = "Valore basso"
        Testo(textName.tCausa3).Txt = "Valore alto"
        Testo(textName.tCausa4).Txt = "Lavoro interrotto"
        Testo(textName.tCausa5).Txt = "Lavoro interrotto"
        Testo(textName.tCausa6).Txt = "Tempo scaduto"
        Testo(textName.tCausa7).Txt = "Scarto"
        Testo(textName.tBuonoB).Txt = "BUONO"
        Testo(textName.tCausaB0).Txt = "Pk basso"
        Testo(textName.tCausaB1).Txt = "Pk alto"
        Testo(textName.tCausaB2).Txt = "Val.basso"
        Testo(textName.tCausaB3).Txt = "Val.alto"
        Testo(textName.tCausaB4).Txt = "Interrot."
        Testo(textName.tCausaB5).Txt = "Interrot."
        Testo(textName.tCausaB6).Txt = "Tempo sc."
        Testo(textName.tCausaB7).Txt = "Scarto"
        Testo(textName.tConfermi).Txt = "Confermi? NO<  >YES"
        Testo(textName.tVersion).Txt = "Versione firmware:"
        Testo(textName.tDecimali).Txt = "Decimali:"
        Testo(textName.tUnitMis).Txt = "Unita' di misura:"
        Testo(textName.tPassword).Txt = "Password:"
        Testo(textName.tEditLav).Txt = "Modifica parametri"
        Testo(textName.tNBuoni).Txt = "Numero pezzi buoni:"
        Testo(textName.tNScarti).Txt = "Numero pezzi scarto:"
        Testo(textName.tWFineMis).Txt = "Attendi fine lavoro"
        Testo(textName.tMancaPz).Txt = "Manca consenso"
        Testo(textName.tEsito).Txt = "Esito:"
        Testo(textName.tVStart).Txt = "Valore di start:"
        Testo(textName.tPowerOff).Txt = "No tensione aliment."
        Testo(textName.tHyster).Txt = "Isteresi per soglie:"
        Testo(textName.tXXXErrMenu).Txt = "No menu and text"
        Testo(textName.tOffset).Txt = "Digital offset:"
        Testo(textName.tGain).Txt = "Gain value:"
        Testo(textName.tErrMem).Txt = "Memory error"
        Testo(textName.tLavoro).Txt = "Lavoro"
        Testo(textName.tAzzera).Txt = "Azzera contatore"
        Testo(textName.tNScartiPPUp).Txt = "Scarti picco alto"
        Testo(textName.tNScartiPPDw).Txt = "Scarti picco basso"
        Testo(textName.tAzzero).Txt = "Azzero? NO<  >YES"
        Testo(textName.tNTotale).Txt = "Contatori:"
        Testo(textName.tTPotenza).Txt = "Ritardo booster:"
        Testo(textName.tTChiudeOtt).Txt = "T.chide serbatoio:"
        Testo(textName.tTApreOtt).Txt = "T.apere serbatoio:"
        Testo(textName.tTLiberaAvv).Txt = "T.libera avvicin.:"
        Testo(textName.tTApreAvv).Txt = "T.avvio avvicin.:"
        Testo(textName.tStsFungo).Txt = "Ausiliari OFF"
        Testo(textName.tStsBarrier).Txt = "Barriera interrotta"
        Testo(textName.tStsPronta).Txt = "Pronto"
        Testo(textName.tStsPushed).Txt = "No contemporaneita'"
        Testo(textName.tStsApproach).Txt = "Avvicinamento"
        Testo(textName.tStsBooster).Txt = "Bressatura"
        Testo(textName.tStsRetBooster).Txt = "Ritorno booster"
        Testo(textName.tStsReturn).Txt = "Ritorno cilindro"
        Testo(textName.tStsNoAir).Txt = "Pressione aria bassa"
        Testo(textName.tStsAttNoTDC).Txt = "Finecorsa premuto"
        Testo(textName.tStsNoSwitch).Txt = "Errore finecorsa"
        Testo(textName.tStsDisabled).Txt = "Manca abilitazione"
        Testo(textName.tINOUTv2).Txt = "I76543210  O76543210"
    End Sub

    ''' <summary>
    ''' Rebuilds menus and texts, then writes an assembler source with the same menu and text tables
    ''' as the upload image, followed by a setup block. The setup block holds default parameters,
    ''' the input and output tables and the password words. Rows name textName and Valori symbols
    ''' instead of numbers, so those enum names must be valid assembler labels. Returns True
    ''' whenever it completes.
    ''' </summary>
    Public Function CreaFileAsm(NomeFile As String,
                            TotInput As Byte,
                            TotOutput As Byte,
                            IDversione As Integer) As Boolean
        Dim TestoASM As String
        Dim Valore As String
        ' Like the upload, this can rewrite IN_START/IN_RUN inputs, and the input table below
        ' prints the rewritten function.
        CreaMenu(TotInput, TotOutput, IDversione)
        CreaTesto()


        Dim sw As New System.IO.StreamWriter(NomeFile)
        Try
            sw.WriteLine("; ********************************************")
            sw.WriteLine("; * ATTENZIONE: per versione con " & TotInput & " IN e " & TotOutput & "OUT *")
            sw.WriteLine("; * NON MODIFICARE !                         *")
            sw.WriteLine("; * questo file viene creato in automatico   *")
            sw.WriteLine("; * tramite il software CP4setup             *")
            sw.WriteLine("; ********************************************")
            sw.WriteLine("")
            ' The Italian comments written into the file mark these fixed addresses as ones not to
            ' move.
            sw.WriteLine("" & vbTab & "org" & vbTab & "0x003000" & vbTab & "; NON SPOSTARE")
            sw.WriteLine("addressMenu")
            sw.WriteLine("" & vbTab & "DB" & vbTab & "0xA5,0x55,0xAA,0x00")
            sw.WriteLine("")
            ' Same two header words that CompilaBuffer writes, here left to the assembler as label
            ' differences.
            sw.WriteLine("pCfgText" & vbTab & "DW" & vbTab & "(tblTEXTS - pCfgText)")
            sw.WriteLine("pCfgMenu" & vbTab & "DW" & vbTab & "(tblMENUS - pCfgMenu)")
            sw.WriteLine("")
            sw.WriteLine("tblMENUS")
            ' Each word is iTabMenuI minus the address of its own word (tblMENUS + 2*I), the same
            ' self-relative offset RiempiBufferMenu computes.
            For I = 0 To Menu.GetLength(0) - 1
                sw.WriteLine("" & vbTab & "DW" & vbTab & "(iTabMenu" & I & " - tblMENUS - " & I * 2 & ")")
            Next I
            sw.WriteLine("")
            For I = 0 To Menu.GetLength(0) - 1
                sw.WriteLine("iTabMenu" & I)
                sw.WriteLine("" & vbTab & "DB" & vbTab & Menu(I).nVoci & ",0")
                For t = 0 To Menu(I).nVoci - 1
                    Dim v1 As Byte
                    Dim v2 As Byte
                    ' Same byte packing as the upload buffer. For example, the Configurazione row of
                    ' Main prints as DB 0x04,tConfig,1,0x02.
                    v1 = Menu(I).Voce(t).TipoLinea1 * &H10 + Menu(I).Voce(t).TipoLinea2
                    v2 = Menu(I).Voce(t).PW * &H40 + Menu(I).Voce(t).Cmd
                    TestoASM = "" & vbTab & "DB" & vbTab
                    Valore = "0x" & v1.ToString("X2")
                    TestoASM = TestoASM & Valore & ","
                    ' Text halves print the textName symbol and value halves the Valori symbol.
                    ' SubMenu and NomeSetPoint halves print the raw number, so a submenu row shows the
                    ' idMenu number.
                    If Menu(I).Voce(t).TipoLinea1 = TipoLinea.TestoDestra Or Menu(I).Voce(t).TipoLinea1 = TipoLinea.TestoSinistra Then
                        Valore = [Enum].GetNames(GetType(textName))(Menu(I).Voce(t).Testo1)
                    ElseIf Menu(I).Voce(t).TipoLinea1 = TipoLinea.ValoreDestra Or Menu(I).Voce(t).TipoLinea1 = TipoLinea.ValoreSinistra Then
                        Valore = [Enum].GetNames(GetType(Valori))(Menu(I).Voce(t).Testo1)
                    Else
                        Valore = CStr(Menu(I).Voce(t).Testo1)
                    End If
                    TestoASM = TestoASM & Valore & ","

                    ' [Enum].GetNames orders by value, so indexing it by the stored number gives the
                    ' right name only while the enum values run 0..n-1.
                    If Menu(I).Voce(t).TipoLinea2 = TipoLinea.TestoDestra Or Menu(I).Voce(t).TipoLinea2 = TipoLinea.TestoSinistra Then
                        Valore = [Enum].GetNames(GetType(textName))(Menu(I).Voce(t).Testo2)
                    ElseIf Menu(I).Voce(t).TipoLinea2 = TipoLinea.ValoreDestra Or Menu(I).Voce(t).TipoLinea2 = TipoLinea.ValoreSinistra Then
                        Valore = [Enum].GetNames(GetType(Valori))(Menu(I).Voce(t).Testo2)
                    Else
                        Valore = CStr(Menu(I).Voce(t).Testo2)
                    End If
                    TestoASM = TestoASM & Valore & ","
                    Valore = "0x" & v2.ToString("X2")
                    TestoASM = TestoASM & Valore
                    sw.WriteLine(TestoASM)
                Next

            Next I
            sw.WriteLine("")
            sw.WriteLine("tblTEXTS")
            ' Self-relative offsets again: each word holds the address of p<name> minus the address of
            ' the word itself.
            For I = 0 To Testo.GetLength(0) - 1
                Valore = [Enum].GetNames(GetType(textName))(I)
                sw.WriteLine("" & vbTab & "DW" & vbTab & "(p" & Valore & " - tblTEXTS - " & I * 2 & ")")
            Next
            sw.WriteLine("")
            For I = 0 To Testo.GetLength(0) - 1
                Valore = [Enum].GetNames(GetType(textName))(I)
                ' Each text gets an equ with its index and a p-prefixed label; PadRight(20) and
                ' PadRight(19) after the extra p keep both columns aligned.
                sw.WriteLine(Valore.PadRight(20) & vbTab & "equ" & vbTab & I)
                sw.WriteLine("p" & Valore.PadRight(19) & vbTab & "DB" & vbTab & Len(Testo(I).Txt) & ",""" & Testo(I).Txt & """")
            Next

            sw.WriteLine("")
            ' Default name strings are padded to 20 characters each.
            sw.WriteLine("" & vbTab & "org" & vbTab & "0x003B80" & vbTab & "; NON SPOSTARE")
            sw.WriteLine("addressNoRamSetup")
            sw.WriteLine("strname" & vbTab & "DB" & vbTab & """CHECK POINT         """)
            sw.WriteLine("val0name" & vbTab & "DB" & vbTab & """SET POINT 0         """)
            sw.WriteLine("val1name" & vbTab & "DB" & vbTab & """SET POINT 1         """)
            sw.WriteLine("val2name" & vbTab & "DB" & vbTab & """SET POINT 2         """)
            sw.WriteLine("val3name" & vbTab & "DB" & vbTab & """SET POINT 3         """)

            sw.WriteLine("")
            ' Default setup values that go into the assembled image: offset 0, gain 1000, 0 decimals
            ' with unit 1, threshold 40, hysteresis 20 and timeout 0.
            sw.WriteLine("" & vbTab & "org" & vbTab & "0x003C00" & vbTab & "; NON SPOSTARE")
            sw.WriteLine("addressSetup")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 0 & vbTab & "; voffset")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 1000 & vbTab & "; vgain")
            sw.WriteLine("" & vbTab & "DB" & vbTab & 0 & "," & 1 & vbTab & "; vdecim,vum")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 40 & vbTab & "; vsoglia")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 20 & vbTab & "; vhysteresis")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 0 & vbTab & "; timeout")
            sw.WriteLine("" & vbTab & "DB" & vbTab & "vAttuale,vPicco" & vbTab & "; fieldUP")
            sw.WriteLine("" & vbTab & "DB" & vbTab & "vEsito,vNULL" & vbTab & "; fieldDW")
            sw.WriteLine("" & vbTab & "DB" & vbTab & 0 & "," & 0 & vbTab & "; opzstr")
            ' The same option word Invia sends through SetupOptions.
            sw.WriteLine("" & vbTab & "DW" & vbTab & _strCfg & vbTab & "; strcfg")
            TestoASM = "" & vbTab & "DB" & vbTab
            ' Version 4 and later get eight input functions, eight output functions and eight zero
            ' bytes. Earlier ones get eight input functions, eight input indices, four output
            ' functions and four output indices. Both layouts take 24 bytes, so pwUtente and the
            ' fields after it keep the same address.
            If (IDversione >= 4) Then
                Dim NumI As Integer = 8
                For I = 0 To NumI - 1
                    Valore = [Enum].GetNames(GetType(InputType))(_ingresso(I).funzione)
                    TestoASM = TestoASM & Valore
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; tipoInp")

                NumI = 8
                TestoASM = "" & vbTab & "DB" & vbTab
                For I = 0 To NumI - 1
                    Valore = [Enum].GetNames(GetType(OutputType))(_uscita(I).funzione)
                    TestoASM = TestoASM & Valore
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; tipoOut")


                NumI = 8
                TestoASM = "" & vbTab & "DB" & vbTab
                For I = 0 To NumI - 1
                    TestoASM = TestoASM & "0"
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; free memory")
            Else
                ' Older layout: it carries the input and output indices that the newer layout leaves
                ' out, for the first four outputs only.
                Dim NumI As Integer = 8
                For I = 0 To NumI - 1
                    Valore = [Enum].GetNames(GetType(InputType))(_ingresso(I).funzione)
                    TestoASM = TestoASM & Valore
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; tipoInp")

                TestoASM = "" & vbTab & "DB" & vbTab
                For I = 0 To NumI - 1
                    TestoASM = TestoASM & _ingresso(I).indice
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; datiInp")

                NumI = 4
                TestoASM = "" & vbTab & "DB" & vbTab
                For I = 0 To NumI - 1
                    Valore = [Enum].GetNames(GetType(OutputType))(_uscita(I).funzione)
                    TestoASM = TestoASM & Valore
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; tipoOut")


                TestoASM = "" & vbTab & "DB" & vbTab
                For I = 0 To NumI - 1
                    TestoASM = TestoASM & _uscita(I).indice
                    If I <> (NumI - 1) Then
                        TestoASM = TestoASM & ","
                    End If
                Next
                sw.WriteLine(TestoASM & vbTab & "; datiOut")
            End If
            ' Password words and timing bytes are written as fixed defaults; none comes from the
            ' profile.
            sw.WriteLine("" & vbTab & "DW" & vbTab & 0 & vbTab & "; pwUtente")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 9724 & vbTab & "; pwConfig")
            sw.WriteLine("" & vbTab & "DW" & vbTab & 0 & vbTab & "; pwSblocco")
            sw.WriteLine("" & vbTab & "DB" & vbTab & 0 & "," & 0 & vbTab & "; tPotenza,tChiudeOtt")
            sw.WriteLine("" & vbTab & "DB" & vbTab & 15 & "," & 0 & vbTab & "; tApreOtt,tLiberaAvv")
            sw.WriteLine("" & vbTab & "DB" & vbTab & 15 & "," & 0 & vbTab & "; tApreAvv,tXXX")
        Finally
            ' The writer is closed here also when a line fails, so the file is not left open; the
            ' file is complete only when every line has been written.
            sw.Close()
        End Try

        Return True
    End Function
End Class
