Imports System.IO.Ports

''' <summary>
''' Drives the device over a serial link with one framed request/reply exchange per command.
''' ApriComunicazione must open the port first. LeggiConfigurazione then fills Setup, and the later
''' setup methods read Setup to choose their frame layout and to bound port numbers. Every command
''' shares buffTX and buffRX, so only one exchange may run at a time. WriteMenuTextMemory streams a
''' byte buffer in polled 64-byte blocks and reports progress through the transfer events.
''' </summary>
Public Class CCheckPoint4
    ''' <summary>
    ''' Values placed in buffTX(1) as the command byte. The one-frame input and output writes of
    ''' levels 0 and 1 send commands 4 and 5 with their own layout, as literals.
    ''' </summary>
    Private Enum CmdCode
        cmdGETINFO = 1
        cmdGETBYTECONFIG = 4
        cmdSETBYTECONFIG = 5
        cmdWRITEFLASH = &H6
        cmdENDSETUP = &H7
        cmdGETPASSWORD = &H13
        cmdSETPASSWORD = &H14
        cmdGETPROPERTY = &H15
    End Enum

    ''' <summary>
    ''' Device description. It stays all zero until LeggiConfigurazione succeeds, so until then
    ''' InputCount and OutputCount are 0 and every SetupInput or SetupOutput call fails its port
    ''' range check.
    ''' </summary>
    Private Structure DatiSetup
        Public NomeMacchina As String
        Public Protocollo As Integer
        Public Estensione As Integer
        Public NumMaxJobs As Integer
        Public JobsAddress As Long
        Public NVmemoryType As Integer
        Public NumMaxInputs As Integer
        Public NumMaxOutput As Integer
    End Structure

    ''' <summary>
    ''' Only WriteMenuTextMemory raises Errore. It uses ERRWRITEMODE when the device never reports
    ''' itself ready after entering write mode, and ERRCOMM for any other failure.
    ''' </summary>
    Public Enum ErrCode
        NOERR = 0
        ERRCOMM
        ERRWRITEMODE
    End Enum

    Public Event Errore(ByVal Tipo As ErrCode)
    Public Event StartTransfer(ByVal Size As Integer)
    ''' <summary>
    ''' Raised on the calling thread before each 64-byte block after the first, with Trasfered set
    ''' to the index of the next buffer byte to be sent.
    ''' </summary>
    Public Event UpdateTransfer(ByVal Trasfered As Integer, ByRef Annulla As Boolean)
    Public Event EndTransfer(ByVal Eseguito As Boolean)

    Private WithEvents MSComm1 As New SerialPort
    ''' <summary>
    ''' Outgoing frame. Callers put the payload length in index 0 and the command in index 1, and
    ''' Invia adds the length and checksum bytes.
    ''' </summary>
    Private buffTX(50) As Byte
    ''' <summary>
    ''' After a successful Invia, index 0 holds the number of payload bytes and indexes 1 onward
    ''' hold the payload. Every command overwrites it.
    ''' </summary>
    Private buffRX(50) As Byte
    Private Setup As DatiSetup
    ''' <summary>
    ''' While True, Invia sends frame bytes back to back without the 1 ms pause. Only
    ''' WriteMenuTextMemory sets it.
    ''' </summary>
    Private ModoConfigurazione As Boolean

    ''' <summary>
    ''' Opens the port at 9600 baud with 8 data bits, no parity and one stop bit. Any exception,
    ''' such as a missing or busy port, returns False instead of being thrown.
    ''' </summary>
    Public Function ApriComunicazione(ByVal Porta As String) As Boolean
        ModoConfigurazione = False

        Try
            MSComm1.PortName = Porta
            MSComm1.BaudRate = 9600
            MSComm1.DataBits = 8
            MSComm1.StopBits = StopBits.One
            MSComm1.Parity = Parity.None
            ' With this 50 ms timeout, each RiceviByte fails once the device has been silent for
            ' 50 ms. That timeout is what ends a failed attempt in Invia.
            MSComm1.ReadTimeout = 50
            MSComm1.Open()
            ' Drops any bytes already received, so the first reply byte read is the length byte of
            ' a fresh reply.
            MSComm1.DiscardInBuffer()

            Return (True)

        Catch ex As Exception
            Return (False)

        End Try
    End Function

    Public Function ChiudiComunicazione() As Boolean
        Try
            MSComm1.Close()
            Return (True)

        Catch ex As Exception
            Return (False)

        End Try
    End Function

    ''' <summary>
    ''' Must run before the port and option methods. It fails unless the device answers the info
    ''' request with one of the two protocol values accepted here and, where needed, the property
    ''' request succeeds.
    ''' </summary>
    Public Function LeggiConfigurazione() As Boolean
        Dim Ris As Boolean

        Ris = ReadProtocollo()
        If (Ris) Then Ris = ((Setup.Protocollo = &H1B) Or (Setup.Protocollo = &H28))

        If (Ris) Then Ris = ReadProperty()

        Return Ris
    End Function

    ''' <summary>
    ''' Sends the info command and expects exactly two payload bytes. If the exchange fails, both
    ''' fields are left at 0.
    ''' </summary>
    Private Function ReadProtocollo() As Boolean
        Dim Ris As Boolean

        Setup.Protocollo = 0
        Setup.Estensione = 0

        Ris = InviaComando(CmdCode.cmdGETINFO)
        If (Ris) Then Ris = (buffRX(0) = &H2)
        If (Ris) Then
            ' Only the low six bits give the extension level. The setup methods branch on this
            ' level: at least 4, then 2 or 3, then 0 or 1.
            Setup.Estensione = buffRX(1) And &H3F
            Setup.Protocollo = buffRX(2)
        End If

        Return Ris
    End Function

    ''' <summary>
    ''' Devices with an extension level of at least 4 report their limits in a six-byte reply. Lower
    ''' levels get fixed defaults of 8 inputs and 4 outputs and always succeed.
    ''' </summary>
    Private Function ReadProperty() As Boolean
        Dim Ris As Boolean

        If (Setup.Estensione >= &H4) Then
            Ris = InviaComando(CmdCode.cmdGETPROPERTY)
            If (Ris) Then Ris = (buffRX(0) = &H6)
            If (Ris) Then
                Setup.NumMaxJobs = buffRX(1)
                ' Bytes 2 and 3 form a little-endian 16-bit address. For example, reply bytes 00
                ' 40 give &H4000.
                Setup.JobsAddress = BitConverter.ToUInt16(buffRX, 2)
                Setup.NVmemoryType = buffRX(4)
                Setup.NumMaxInputs = buffRX(5)
                Setup.NumMaxOutput = buffRX(6)
            End If

        Else
            Setup.NumMaxJobs = 1
            Setup.JobsAddress = &H4000
            Setup.NVmemoryType = 0
            Setup.NumMaxInputs = 8
            Setup.NumMaxOutput = 4
            Ris = True
        End If


        Return Ris
    End Function

    Public ReadOnly Property Estensioni() As Integer
        Get
            Return Setup.Estensione
        End Get
    End Property

    ''' <summary>
    ''' Builds a frame with no parameters. For example, cmdGETINFO goes on the wire as 02 01 03: the
    ''' length 1 is bumped to 2, the command is 1, and the checksum is 2+1.
    ''' </summary>
    Private Function InviaComando(ByVal Comando As CmdCode) As Boolean
        buffTX(0) = &H1
        buffTX(1) = Comando
        Return Invia()
    End Function

    ''' <summary>
    ''' Sends buffTX as a framed packet and reads one framed reply into buffRX. It returns True only
    ''' when a nonzero length byte, the whole payload and a matching checksum have all arrived.
    ''' </summary>
    Private Function Invia() As Boolean
        Dim Ris As Boolean
        Dim Dato As Byte
        Dim I As Integer
        Dim J As Integer
        Dim CheckSum As Long

        ' Clearing the length here means a failed exchange never leaves an earlier reply looking
        ' valid.
        buffRX(0) = &H0

        ' Turns the payload count into the frame count, which includes the length byte itself. The
        ' checksum then lands at this new index.
        buffTX(0) += 1
        CheckSum = 0

        ' The checksum is the low byte of the sum of the length byte and the payload. A result of
        ' 0 is sent as 1, so for example a sum of &H100 goes out as 01. The checksum byte is
        ' therefore never 0.
        For J = 0 To buffTX(0) - 1
            CheckSum += buffTX(J)
        Next
        CheckSum = CheckSum And &HFF
        If (CheckSum = 0) Then CheckSum = &H1
        buffTX(buffTX(0)) = CheckSum

        Ris = False
        If (MSComm1.IsOpen) Then

            ' Up to four attempts, each resending the whole frame. An attempt ends early on a
            ' write exception, a read timeout or a zero first byte.
            For I = 1 To 4

                For J = 0 To buffTX(0)
                    If (Not ModoConfigurazione) Then
                        Wait(1)
                    End If
                    Ris = InviaByte(buffTX(J))
                    If (Not Ris) Then
                        Exit For
                    End If
                Next

                If (Ris) Then
                    ' The first reply byte is the reply length. A value of 0 is treated like no
                    ' answer and causes another attempt.
                    Ris = RiceviByte(Dato)
                    If (Ris And (Dato > 0)) Then
                        buffRX(0) = Dato
                        Exit For
                    End If
                    Ris = False
                    If (Not ResetPic()) Then
                        Exit For
                    End If

                Else
                    If (Not ResetPic()) Then
                        Exit For
                    End If
                End If

            Next
            ' Replies longer than 50 would not fit in buffRX, so they are rejected before any
            ' payload is read.
            If (Ris) Then Ris = (buffRX(0) <= 50)
            If (Ris) Then
                ' The reply checksum follows the same rule as the request: sum the length and
                ' payload, keep the low byte, and use 1 in place of 0.
                CheckSum = buffRX(0)
                ' Reads length minus 1 payload bytes. The checksum byte is read separately after
                ' this loop.
                For J = 1 To buffRX(0) - 1
                    Ris = RiceviByte(Dato)
                    If (Not Ris) Then
                        Exit For
                    Else
                        buffRX(J) = Dato
                        CheckSum += Dato
                    End If
                Next

                If (Ris) Then Ris = RiceviByte(Dato)
                If (Ris) Then
                    CheckSum = CheckSum And &HFF
                    If (CheckSum = 0) Then CheckSum = &H1
                    If (CheckSum <> Dato) Then
                        Ris = False
                    End If
                End If
                ' Converts the length to a payload count. For example, a length byte of 2 followed
                ' by one byte 01 leaves buffRX(0)=1 and buffRX(1)=1, which is the acknowledgement
                ' shape most callers check for.
                If (Ris) Then buffRX(0) -= 1
            End If

        End If

        Return Ris

    End Function

    Private Function InviaByte(ByVal Valore As Byte,
                               Optional ByVal IgnoraErrori As Boolean = False
                              ) As Boolean
        Dim Dato(0) As Byte


        Dato(0) = Valore
        Try
            MSComm1.Write(Dato, 0, 1)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ReadByte returns -1 at end of stream, and CByte throws on that. That exception, like a
    ''' timeout, is turned into False.
    ''' </summary>
    Private Function RiceviByte(ByRef Risposta As Byte) As Boolean
        Try
            Risposta = CByte(MSComm1.ReadByte())
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function ResetPic() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Sends command &amp;H0F with the two caller codes as its parameters.
    ''' </summary>
    Public Function ResetCPU(ByVal Code1 As Byte, ByVal Code2 As Byte) As Boolean
        buffTX(0) = &H3
        buffTX(1) = &HF
        buffTX(2) = Code1
        buffTX(3) = Code2
        Invia()

        Return True
    End Function

    ''' <summary>
    ''' Assigns a function, and on extension levels 2 and 3 also an index, to input Porta. Porta
    ''' must be below InputCount, and Funzione and PortIndex must fit in a byte. A negative
    ''' PortIndex is sent as 0.
    ''' </summary>
    Public Function SetupInput(ByVal Porta As Byte, ByVal Funzione As Integer, ByVal PortIndex As Integer) As Boolean
        Dim Ris As Boolean

        Ris = (Porta < InputCount)

        ' From level 4 up, only the function is written, through command 5 with marker &HA5 at
        ' address 20+Porta.
        If (Setup.Estensione >= 4) Then
            If (Ris) Then
                buffTX(0) = &H4
                buffTX(1) = CmdCode.cmdSETBYTECONFIG
                buffTX(2) = &HA5
                buffTX(3) = 20 + Porta
                buffTX(4) = Funzione
                Ris = Invia()
                If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)
            End If

        Else
            ' On levels 2 and 3, the function and the index go in two separate writes. With
            ' InputCount=8 and Porta=3, they go to addresses 23 and 31, and the second write
            ' happens only if the first is acknowledged.
            If (Setup.Estensione > 1) Then
                If (Ris) Then
                    buffTX(0) = &H4
                    buffTX(1) = CmdCode.cmdSETBYTECONFIG
                    buffTX(2) = &HA5
                    buffTX(3) = 20 + Porta
                    buffTX(4) = Funzione
                    Ris = Invia()
                    If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)
                End If

                ' il primo byte scrive l'opzione
                ' il secondo byte cerca di caricare un indice da barcode


                If (Ris) Then
                    buffTX(0) = &H4
                    buffTX(1) = CmdCode.cmdSETBYTECONFIG
                    buffTX(2) = &HA5
                    buffTX(3) = 20 + Porta + InputCount
                    buffTX(4) = IIf(PortIndex < 0, 0, PortIndex)
                    Ris = Invia()
                    If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)
                End If

            Else
                ' Levels 0 and 1 use command 4, which carries port, function and index in a single
                ' frame.
                If (Ris) Then
                    buffTX(0) = &H4
                    buffTX(1) = &H4
                    buffTX(2) = Porta
                    buffTX(3) = Funzione
                    buffTX(4) = IIf(PortIndex < 0, 0, PortIndex)
                    Ris = Invia()
                    If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)
                End If
            End If
        End If

        Return Ris
    End Function

    ''' <summary>
    ''' The output counterpart of SetupInput, with the same range check, byte limits and
    ''' negative-index handling, based on OutputCount.
    ''' </summary>
    Public Function SetupOutput(ByVal Porta As Byte, ByVal funzione As Integer, ByVal PortIndex As Integer) As Boolean
        Dim Ris As Boolean

        Ris = (Porta < OutputCount)

        If (Setup.Estensione >= 4) Then
            If (Ris) Then
                buffTX(0) = &H4
                buffTX(1) = CmdCode.cmdSETBYTECONFIG
                buffTX(2) = &HA5
                buffTX(3) = 28 + Porta
                buffTX(4) = funzione
                Ris = Invia()
                If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)
            End If

        Else
            ' On levels 2 and 3, the output addresses follow both input blocks. With InputCount=8,
            ' OutputCount=4 and Porta=1, the function goes to 20+1+16=37 and the index to 37+4=41.
            If (Setup.Estensione > 1) Then
                If (Ris) Then
                    buffTX(0) = &H4
                    buffTX(1) = CmdCode.cmdSETBYTECONFIG
                    buffTX(2) = &HA5
                    buffTX(3) = 20 + Porta + (InputCount * 2)
                    buffTX(4) = funzione
                    Ris = Invia()
                    If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

                End If
                If (Ris) Then
                    buffTX(0) = &H4
                    buffTX(1) = CmdCode.cmdSETBYTECONFIG
                    buffTX(2) = &HA5
                    buffTX(3) = 20 + Porta + (InputCount * 2) + OutputCount
                    buffTX(4) = IIf(PortIndex < 0, 0, PortIndex)
                    Ris = Invia()
                    If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)
                End If
            Else
                ' Levels 0 and 1 send port, function and index in one command 5 frame, without the
                ' &HA5 marker.
                If (Ris) Then
                    buffTX(0) = &H4
                    buffTX(1) = &H5
                    buffTX(2) = Porta
                    buffTX(3) = funzione
                    buffTX(4) = IIf(PortIndex < 0, 0, PortIndex)

                    Ris = Invia()
                    If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

                End If
            End If
        End If

        Return Ris

    End Function

    ''' <summary>
    ''' Only levels above 1 receive the options, as two byte writes. For levels 0 and 1, nothing is
    ''' sent and True is returned.
    ''' </summary>
    Public Function SetupOptions(ByVal Opzioni As UInt16) As Boolean
        Dim Ris As Boolean
        Dim Dati() As Byte

        Ris = True
        ' GetBytes is little-endian, so for Opzioni=&H0102 the value 02 goes to address &H12 and
        ' 01 to address &H13.
        Dati = BitConverter.GetBytes(Opzioni)

        If (Setup.Estensione > 1) Then
            If (Ris) Then
                buffTX(0) = &H4
                buffTX(1) = CmdCode.cmdSETBYTECONFIG
                buffTX(2) = &HA5
                buffTX(3) = &H12
                buffTX(4) = Dati(0)
                Ris = Invia()
                If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

            End If
            If (Ris) Then
                buffTX(0) = &H4
                buffTX(1) = CmdCode.cmdSETBYTECONFIG
                buffTX(2) = &HA5
                buffTX(3) = &H13
                buffTX(4) = Dati(1)
                Ris = Invia()
                If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

            End If

        End If

        Return Ris
    End Function

    ''' <summary>
    ''' Sends the end-of-setup command with no parameters and passes on whether the exchange
    ''' succeeded, without checking the reply payload.
    ''' </summary>
    Public Function WriteConfigurazione() As Boolean
        Return InviaComando(CmdCode.cmdENDSETUP)
    End Function

    ''' <summary>
    ''' Sends a random byte with password slot iPW. It then computes locally what the device should
    ''' answer for this password and compares that with the two reply bytes.
    ''' </summary>
    Public Function TestPassword(ByVal iPW As Integer, ByVal Password As Integer) As Boolean
        Dim Ris As Boolean
        Dim Random As Integer
        Dim Codice As Integer
        Dim Crypt() As Byte
        Dim temp1 As Integer
        Dim temp2 As Integer
        Dim temp3 As Integer

        ' Rnd()*256 rounds to a value between 0 and 256, and the mask folds 256 to 0, so the
        ' challenge always fits in one byte.
        Random = Math.Round(Rnd() * &H100) And &HFF

        buffTX(0) = &H3
        buffTX(1) = CmdCode.cmdGETPASSWORD
        buffTX(2) = iPW
        buffTX(3) = Random
        Ris = Invia()
        If (Ris) Then Ris = (buffRX(0) = &H2)
        If (Ris) Then
            Crypt = BitConverter.GetBytes(Password)

            ' Rotates the challenge left by one bit within eight bits. For example, &H81 becomes
            ' &H03.
            Codice = Random
            If (Codice And &H80) Then
                Codice = Codice And &H7F
                Codice = Codice * 2
                Codice = Codice + 1
            Else
                Codice = Codice * 2
            End If

            ' The first expected byte is the low password byte XORed with the high nibble of the
            ' rotated challenge, then nibble-swapped, then XORed with 8. For password &H1234 and
            ' challenge &H81, this gives &H34, then &H43, then &H4B.
            temp1 = Codice And &HF0
            temp2 = Crypt(0) Xor temp1

            temp1 = (temp2 And &HF0) / &H10
            temp2 = ((temp2 And &HF) * &H10) + temp1

            temp2 = temp2 Xor 8

            ' The second expected byte is the high password byte XORed with the low three bits of
            ' the rotated challenge, then XORed with &H10, then rotated left. For the same
            ' example, this gives &H11, then &H01, then &H02.
            temp1 = Codice And &H7
            temp3 = Crypt(1) Xor temp1
            temp3 = temp3 Xor &H10

            If (temp3 And &H80) Then
                temp3 = temp3 And &H7F
                temp3 = temp3 * 2
                temp3 = temp3 + 1
            Else
                temp3 = temp3 * 2
            End If

            Ris = (temp2 = buffRX(1)) And (temp3 = buffRX(2))
        End If


        Return Ris
    End Function

    ''' <summary>
    ''' Only the two low bytes of Password are sent. They are followed by a byte holding the low
    ''' byte of the sum of slot, low and high bytes, and Invia then adds its own frame checksum
    ''' after that.
    ''' </summary>
    Public Function WritePassword(ByVal iPW As Integer, ByVal Password As Long) As Boolean
        Dim Ris As Boolean
        Dim Dati() As Byte

        Dati = BitConverter.GetBytes(Password)

        Me.buffTX(0) = &H5
        Me.buffTX(1) = CmdCode.cmdSETPASSWORD
        Me.buffTX(2) = iPW
        Me.buffTX(3) = Dati(0)
        Me.buffTX(4) = Dati(1)
        Me.buffTX(5) = (CLng(Me.buffTX(2)) + Me.buffTX(3) + Me.buffTX(4)) And &HFF

        Ris = Invia()
        If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

        Return Ris
    End Function

    ''' <summary>
    ''' The sequence is: enter write mode, wait for the ready flag, start the text write, send four
    ''' &amp;HFF lead bytes, stream the buffer with a flush command every 64 bytes, then close with
    ''' a fixed trailer and wait for the busy flags to clear. ModoConfigurazione is reset and
    ''' EndTransfer is raised on every path.
    ''' </summary>
    Public Function WriteMenuTextMemory(ByVal Buffer() As Byte, ByVal SizeBuffer As Integer) As Boolean
        Dim Ris As Boolean
        Dim I As Integer
        Dim ProgressCount As Integer
        Dim Annulla As Boolean
        Dim ErrGen As ErrCode

        Annulla = False
        ErrGen = ErrCode.NOERR

        RaiseEvent StartTransfer(SizeBuffer)

        buffTX(0) = 3
        buffTX(1) = CmdCode.cmdWRITEFLASH
        buffTX(2) = 2
        buffTX(3) = 1
        Ris = Invia()

        If (Ris) Then Ris = (buffRX(0) = 1) And (buffRX(1) = 1)

        ' Set before the checks so that every text byte goes out without the per-byte pause. It is
        ' cleared again after the transfer whatever the outcome.
        ModoConfigurazione = True
        If (Ris) Then
            ' The two-second pause comes before the 100 ms ready poll starts. If the device is not
            ' ready even then, the failure is reported as ERRWRITEMODE rather than ERRCOMM.
            Wait(2000)
            If (Not WaitMenuText()) Then
                ErrGen = ErrCode.ERRWRITEMODE
                Ris = False
            End If
        End If

        If (Ris) Then
            buffTX(0) = 2
            buffTX(1) = CmdCode.cmdWRITEFLASH
            buffTX(2) = 3
            Ris = Invia()

            If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

            If (Ris) Then Ris = WaitMenuText()

            ' byte inizio scrittura testi 
            If (Ris) Then
                Ris = SendByteMenuText(&HFF)
            End If
            ' byte inizio scrittura testi 
            If (Ris) Then
                Ris = SendByteMenuText(&HFF)
            End If
            ' byte inizio scrittura testi 
            If (Ris) Then
                Ris = SendByteMenuText(&HFF)
            End If
            ' byte inizio scrittura testi 
            If (Ris) Then
                Ris = SendByteMenuText(&HFF)
            End If

            ' Starts at 4 because the four lead bytes fill the first block. The first flush
            ' therefore comes after 60 buffer bytes, at I=60, and then every 64 bytes.
            ProgressCount = 4
            For I = 0 To SizeBuffer - 1

                If (ProgressCount = 64) Then
                    If (Ris) Then
                        buffTX(0) = 2
                        buffTX(1) = CmdCode.cmdWRITEFLASH
                        buffTX(2) = 5
                        Ris = Invia()

                        If (Ris) Then Ris = (buffRX(0) = &H1) And (buffRX(1) = &H1)

                    End If
                    RaiseEvent UpdateTransfer(I, Annulla)
                    If (Annulla) Then Ris = False
                    Wait(1000)

                    If (Ris) Then Ris = WaitMenuText()
                    ProgressCount = 0
                End If

                If (Ris) Then
                    Ris = SendByteMenuText(Buffer(I))
                End If
                If (Not Ris) Then Exit For
                ProgressCount += 1
            Next

            ' The closing frame has a length of 6 followed by command 6, subcommand 6 and the
            ' fixed bytes &HA5, &H55, &HAA and 0.
            If (Ris) Then
                buffTX(0) = 6
                buffTX(1) = CmdCode.cmdWRITEFLASH
                buffTX(2) = 6
                buffTX(3) = &HA5
                buffTX(4) = &H55
                buffTX(5) = &HAA
                buffTX(6) = 0
                Ris = Invia()

                If (Ris) Then Ris = (buffRX(0) = 1) And (buffRX(1) = 1)

                If (Ris) Then
                    Dim DataFine As Date

                    Wait(2000)
                    ' After the two-second pause, the flags get 100 ms to show both low bits
                    ' clear. The loop exits with True when they are clear, and with False on a
                    ' poll failure or timeout.
                    DataFine = Now.AddMilliseconds(100)

                    Do
                        ' CheckIfOk

                        Dim Flags As Byte
                        Ris = ReadWriteTextFlags(Flags)
                        If (Ris) Then
                            If ((Flags And &H3) = 0) Then Exit Do
                        End If

                        If (Now > DataFine) Then Ris = (False)
                        If (Not Ris) Then Exit Do

                    Loop
                End If
            End If
        End If
        ModoConfigurazione = False
        If (Not Ris) Then
            If (ErrGen = ErrCode.NOERR) Then ErrGen = ErrCode.ERRCOMM
            RaiseEvent Errore(ErrGen)
        End If
        RaiseEvent EndTransfer(Ris)
        Return (Ris)
    End Function

    ''' <summary>
    ''' Reads the write-status byte through subcommand 1. Only a reply with exactly one payload byte
    ''' is accepted.
    ''' </summary>
    Private Function ReadWriteTextFlags(ByRef Flags As Byte) As Boolean
        Dim Ris As Boolean


        Me.buffTX(0) = 2
        Me.buffTX(1) = CmdCode.cmdWRITEFLASH
        Me.buffTX(2) = 1
        Ris = Invia()

        If (Not Ris) Then Return (False)
        If (Not (buffRX(0) = 1)) Then Return (False)
        Flags = buffRX(1)

        Return (True)

    End Function

    ''' <summary>
    ''' Each text byte is sent in its own frame and must be acknowledged. The method then waits for
    ''' the device to report ready again before the next byte.
    ''' </summary>
    Private Function SendByteMenuText(ByRef Dato As Byte) As Boolean
        Dim Ris As Boolean

        Me.buffTX(0) = 3
        Me.buffTX(1) = CmdCode.cmdWRITEFLASH
        Me.buffTX(2) = 4
        Me.buffTX(3) = Dato
        Ris = Invia()

        If (Not Ris) Then Return (False)
        If (Not (buffRX(0) = 1) Or Not (buffRX(1) = 1)) Then Return (False)

        Return (WaitMenuText())

    End Function

    ''' <summary>
    ''' Polls the status byte until its two low bits equal 1, for at most about 100 ms. At least one
    ''' poll always runs, and a failed poll ends the wait at once.
    ''' </summary>
    Private Function WaitMenuText() As Boolean
        Dim Ris As Boolean
        Dim DataFine As Date
        Dim Flags As Byte

        DataFine = Now.AddMilliseconds(100)

        Do
            ' CheckIfOk

            Ris = ReadWriteTextFlags(Flags)
            If (Not Ris) Then Return (Ris)
            If ((Flags And 3) = 1) Then Exit Do

            If (Now > DataFine) Then Return (False)
        Loop

        Return (True)
    End Function

    ''' <summary>
    ''' Blocks the calling thread by looping on the clock until the interval has passed.
    ''' </summary>
    Private Sub Wait(ByVal millisecondi)
        Dim dataFine As Date

        dataFine = Now.AddMilliseconds(millisecondi)

        Do Until Now > dataFine
        Loop

    End Sub

    ''' <summary>
    ''' Narrows the Integer count to a Byte. The counts come either from single reply bytes or from
    ''' small defaults, so they always fit.
    ''' </summary>
    Public ReadOnly Property InputCount() As Byte
        Get
            Return (Setup.NumMaxInputs)
        End Get

    End Property

    Public ReadOnly Property OutputCount() As Byte
        Get
            Return (Setup.NumMaxOutput)
        End Get
    End Property

End Class
