Imports System.IO.Ports

''' <summary>
''' Drives the whole update over one SerialPort: UpdateFirmware opens the port, reads the device
''' version, then calls ScriviFirmware twice over the same file, and reports through the four
''' events.
''' </summary>
Public Class CCheckPoint4updater
    Public Event Errore(Codice As ErrCode)
    Public Event StartTransfer(Size As Integer)
    ''' <summary>
    ''' Annulla is ByRef so a handler can set it to True; ScriviFirmware then stops the write loop
    ''' and returns False.
    ''' </summary>
    Public Event UpdateTransfer(Trasfered As Integer, ByRef Annulla As Boolean)
    Public Event EndTransfer(Eseguito As Boolean)

    Public Enum ErrCode
        NOERR
        ERRTX
        ERRNOANSW
        WRONGFILE
        ERRFALLITO
        ERRNOCOMPAT
    End Enum


    ''' <summary>
    ''' One port is shared by every method, so calls must run one after another; each request and
    ''' its reply byte assume no other traffic on the line.
    ''' </summary>
    Dim WithEvents MSComm1 As New SerialPort
    ''' <summary>
    ''' Running count of file characters plus two per line, shared by both write passes and reset
    ''' only in UpdateFirmware, so progress keeps rising across the passes.
    ''' </summary>
    Dim ByteTrasferiti As Integer

    Public Function ApriComunicazione(Porta As String) As Boolean
        Try
            MSComm1.PortName = Porta
            MSComm1.BaudRate = 115200
            MSComm1.DataBits = 8
            MSComm1.StopBits = StopBits.One
            MSComm1.Parity = Parity.None
            ' With a 50 ms timeout, a TimeoutException from ReadByte marks "no reply" or "line
            ' empty"; the drain loops and the reply reads depend on it.
            MSComm1.ReadTimeout = 50
            MSComm1.Open()
            'svuoto la linea
            MSComm1.DiscardInBuffer()
            Return True
        Catch ex As Exception
            ' Any failure while setting up or opening the port gives False without raising Errore;
            ' UpdateFirmware raises ERRTX itself.
            Return False
        End Try
    End Function

    Public Function ChiudiComunicazione() As Boolean
        Try
            MSComm1.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Makes up to five attempts: send byte 10 and read one reply byte. After a send failure or a
    ''' read timeout, it drains the input until a read times out, then retries. Callers treat 0 as
    ''' failure, so a device answering 0 looks the same as one that never answered.
    ''' </summary>
    Private Function GetVersione() As Byte
        Dim Risposta(0) As Byte
        For I As Byte = 1 To 5
            If InviaByte(10) Then
                Try
                    For J As Byte = 0 To Risposta.Length - 1
                        Risposta(J) = MSComm1.ReadByte
                    Next
                    Return Risposta(0)
                Catch ex As Exception

                End Try
            End If
            Try
                ' The loop has no exit condition; only the ReadByte timeout ends it, once the
                ' input buffer is empty.
                Do
                    MSComm1.ReadByte()
                Loop
            Catch ex As Exception

            End Try
        Next
        ' Raised once, after all five attempts fail; a send failure has already raised ERRTX on
        ' each attempt.
        RaiseEvent Errore(ErrCode.ERRNOANSW)
        Return 0
    End Function
    Private Function InviaByte(Valore As Byte, Optional IgnoraErrori As Boolean = False) As Boolean
        Dim Buf(0) As Byte
        Buf(0) = Valore
        Try
            MSComm1.Write(Buf, 0, 1)
            Return True
        Catch ex As Exception
            If Not IgnoraErrori Then RaiseEvent Errore(ErrCode.ERRTX)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sends the three low bytes of the address, then reads one reply byte that must equal 1; a
    ''' timeout gives False with no event.
    ''' </summary>
    Private Function SendIndirizzo(ByRef Indirizzo As Integer) As Boolean
        ' On a little-endian machine B(0) is the lowest byte: 2112 (&H840) goes out as &H40, &H08,
        ' &H00, and the fourth byte is never sent.
        Dim B() As Byte = BitConverter.GetBytes(Indirizzo)
        Dim Risposta(0) As Byte
        If Not InviaByte(B(0), False) Then Return False
        If Not InviaByte(B(1), False) Then Return False
        If Not InviaByte(B(2), False) Then Return False
        Try
            For J As Byte = 0 To Risposta.Length - 1
                Risposta(J) = MSComm1.ReadByte
            Next
            Return Risposta(0) = 1
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reorders the characters of a file line by its length; lines of any other length pass through
    ''' unchanged. With length 7, "ABCDEFG" becomes "CDEFGAB", which is chars 3-7 followed by chars
    ''' 1-2.
    ''' </summary>
    Private Function Decodifica(ByRef Linea As String) As String
        If Len(Linea) = 8 Then
            Return Mid(Linea, 8, 1) & Mid(Linea, 1, 2) & Mid(Linea, 3, 5)
        ElseIf Len(Linea) = 7 Then
            Return Mid(Linea, 3, 5) & Mid(Linea, 1, 2)
        ElseIf Len(Linea) = 11 Then
            Return Mid(Linea, 3, 4) & Mid(Linea, 1, 2) & Mid(Linea, 7, 5)
        ElseIf Len(Linea) = 12 Then
            Return Mid(Linea, 4, 1) & Mid(Linea, 1, 3) & Mid(Linea, 10, 3) & Mid(Linea, 5, 5)
        ElseIf Len(Linea) = 13 Then

            Return Mid(Linea, 4, 4) & Mid(Linea, 8, 5) & Mid(Linea, 1, 3) & Mid(Linea, 13, 1)
        ElseIf Len(Linea) = 15 Then
            Return Mid(Linea, 9, 7) & Mid(Linea, 1, 7) & Mid(Linea, 8, 1)
        ElseIf Len(Linea) = 16 Then
            Return Mid(Linea, 10, 7) & Mid(Linea, 1, 7) & Mid(Linea, 8, 2)
        Else
            Return Linea
        End If
    End Function
    ''' <summary>
    ''' Reads and discards one stale byte, sends byte 14 and the address, and expects two replies of
    ''' 1: one from SendIndirizzo, one read here. It then checks each CheckSize-byte chunk of the
    ''' EraseSize range.
    ''' </summary>
    Private Function EraseBanco(ByRef Indirizzo As Integer, EraseSize As Short, CheckSize As Short) As Boolean
        Dim Risposta(0) As Byte
        Dim CodControl As Integer = 0
        Dim OkRet As Boolean
        'svuoto linea
        Try
            For J As Byte = 0 To Risposta.Length - 1
                Risposta(J) = MSComm1.ReadByte
            Next
        Catch ex As Exception
        End Try
        If Not InviaByte(14) Then Return False
        If Not SendIndirizzo(Indirizzo) Then Return False
        OkRet = False
        Try
            For J As Byte = 0 To Risposta.Length - 1
                Risposta(J) = MSComm1.ReadByte
            Next
            OkRet = Risposta(0) = 1
        Catch ex As Exception
            Return False
        End Try
        If Not OkRet Then Return False
        ' EraseSize 64 and CheckSize 8 give I = 0 to 7: eight checks at Indirizzo, Indirizzo+8, …
        ' Indirizzo+56.
        For I = 0 To CInt(EraseSize / CheckSize - 1)
            ' The expected reply matches the sum that the write loop would form for CheckSize
            ' bytes of &HFF. &HFF rotates to &HFF and XOR &H20 gives &HDF, and 8*&HDF = 1784 and
            ' 8*&HFF = 2040 both reduce to 248. CheckSize 32 gives 224.
            CodControl = (CheckSize * &HFF) And &HFF
            If Not InviaByte(&H12S) Then Return False
            If Not SendIndirizzo(Indirizzo + CheckSize * I) Then Return False
            Try
                For J As Byte = 0 To Risposta.Length - 1
                    Risposta(J) = MSComm1.ReadByte
                Next
                If Not Risposta(0) = CodControl Then Return False
            Catch ex As Exception
                Return False
            End Try
        Next
        Return True
    End Function
    ''' <summary>
    ''' Encodes one data byte before sending it. Indice is the byte's position in the bank, and the
    ''' XOR with &amp;H40 applies only at positions where (8-Indice) And 2 is 0: 0, 3, 4, 7, and so
    ''' on.
    ''' </summary>
    Private Function TxByteCodificato(ByRef Valore As Byte, ByRef Indice As Short) As Boolean
        Dim Y As Short = Valore
        If (((8 - Indice) And &H2) = 0) Then
            Y = Y Xor &H40
        End If
        ' Adding &HFF to an odd value, then halving, rotates the 8-bit value right by one. &H43
        ' becomes 322, then 161 (&HA1), and the XOR with 4 then gives &HA5.
        If (Y And 1) Then
            Y += &H100
            Y -= 1
        End If
        ' After the odd case is adjusted, Y is always even here, so the division is exact despite
        ' the floating-point "/".
        Y /= 2
        Y = Y Xor &H4
        Return InviaByte(Y, False)
    End Function
    ''' <summary>
    ''' Writes one pass of the file. The first line must be the header that matches the device
    ''' version. Each later line is decoded and parsed as "address:value1:value2", one two-byte word
    ''' per line, with addresses two apart. UltimoBanco False writes every line at 2112 or above;
    ''' True writes only 2048-2111.
    ''' </summary>
    Private Function ScriviFirmware(Versione As Short, NomeFile As String, UltimoBanco As Boolean) As Boolean
        Dim Riga As String
        Dim Pos1, Pos2 As Short
        Dim Indirizzo As Integer
        Dim Pagina As Integer = 0
        Dim Valore1, Valore2 As Short
        Dim IndiceBanco As Integer
        Dim CodControl As Integer
        Dim Ok As Boolean = True
        Dim Esci As Boolean
        ' All sizes are in bytes, while Pagina counts words. DimPagina/2 words form one checksum
        ' block, DimBuffer/2 words one send burst, and DimBanco/2 words one bank.
        Dim DimBanco As Short = 64
        Dim DimPagina As Short = 64
        Dim DimBuffer As Short = 8
        Dim Risposta(0) As Byte
        Dim StartBanco As ULong = 0
        Dim Annulla As Boolean = False
        ' Fixed file number 1, so two calls must never overlap; FileClose at the end frees it for
        ' the next pass, also when a line fails to parse.
        FileOpen(1, NomeFile, OpenMode.Input)
        Try
            Riga = LineInput(1)
            If Versione = &H81S Then
                'CPK169
                DimBanco = 64
                DimPagina = 32
                DimBuffer = 32
                Ok = (Riga = "11")
            ElseIf Versione = &H8ES Then
                'CPK30 reader
                DimBanco = 64
                DimPagina = 8
                DimBuffer = 8
                Ok = (Riga = "1E")
            ElseIf Versione = &H90S Then
                'PowerConsole G4
                DimBanco = 64
                DimPagina = 32
                DimBuffer = 32
                Ok = (Riga = "2A")
            ElseIf Versione = &H94S Then
                'New Smartmeter
                DimBanco = 64
                DimPagina = 8
                DimBuffer = 8
                Ok = (Riga = "2E")
            Else
                Ok = False
            End If
            ' An unknown version also lands here, so a device this code does not list reports
            ' WRONGFILE rather than ERRNOCOMPAT.
            If Not Ok Then RaiseEvent Errore(ErrCode.WRONGFILE)
            If Ok Then
                ' The first pass clears the 2048 bank up front but never writes it; the second pass
                ' writes it and skips this step.
                If Not UltimoBanco Then
                    Ok = EraseBanco(2048, DimBanco, DimBuffer)
                End If
            End If
            If Ok Then
                Do
                    'LINEARE PER INSEGUIMENTO
                    If EOF(1) Then
                        ' At end of file with a bank part-written, the loop pads with &HFF words at
                        ' the next addresses until Pagina returns to 0 at the bank end. The next
                        ' address follows the last word written in the block at IndiceBanco, not the
                        ' last line read, which the second pass may have skipped.
                        If Pagina = 0 Then
                            Exit Do
                        End If
                        Indirizzo = IndiceBanco + ((Pagina - 1) And (DimPagina / 2 - 1)) * 2 + 2
                        Pos1 = -1
                        Esci = True
                    Else
                        Riga = LineInput(1)
                        Riga = Decodifica(Riga)
                        Pos1 = InStr(1, Riga, ":")
                        ' Val reads the address up to the first colon; a line with no colon, such
                        ' as a blank one, reads as address 0, which neither pass writes.
                        Indirizzo = Val(Mid$(Riga, 1, Math.Max(Pos1 - 1, 0)))
                        Esci = (Indirizzo >= 2048 + DimBanco)
                        ' In the second pass the test flips, so progress counts lines below 2112,
                        ' which includes lines below 2048 that are never written.
                        If UltimoBanco Then Esci = Not Esci
                        If Esci Then
                            ' The extra 2 counts the line end, so the running total tracks FileLen
                            ' and, divided by 100, meets the StartTransfer size.
                            ByteTrasferiti += (Len(Riga) + 2S)
                            'giusto ma troppi passaggi
                            RaiseEvent UpdateTransfer(CInt(ByteTrasferiti / 100.0), Annulla)
                            If Annulla Then
                                Ok = False
                                Exit Do
                            End If
                        End If

                        If UltimoBanco Then
                            ' Only the 2048-2111 bank is written in this pass.
                            Esci = ((Indirizzo < 2048 + DimBanco) And (Indirizzo >= 2048))
                        Else
                            If StartBanco > 0 Then
                                If Indirizzo >= StartBanco Then Esci = False
                            End If
                        End If
                    End If
                    If Esci Then
                        ' The start of each checksum block fixes its base address and clears the
                        ' running sum.
                        If (Pagina And (DimPagina / 2 - 1)) = 0 Then
                            IndiceBanco = Indirizzo
                            CodControl = 0
                        End If
                        ' Pagina 0 marks a new bank, so the bank is checked and cleared at this
                        ' address before its first word.
                        If Pagina = 0 Then
                            If Ok Then Ok = EraseBanco(Indirizzo, DimBanco, DimBuffer)
                        End If
                        'fare controllo su indirizzo indice con riga
                        If Not Indirizzo = IndiceBanco + Pagina * 2 Then
                            Ok = Ok
                        End If
                        ' Each burst opens with byte &H10 and its start address. With DimBuffer 8,
                        ' words 0-3 go in one burst, and the reply is read when Pagina reaches 4.
                        If ((Pagina And (DimBuffer / 2 - 1)) = 0) Then
                            If Ok Then Ok = InviaByte(&H10S)
                            If Ok Then Ok = SendIndirizzo(Indirizzo)
                        End If
                        ' Padding words have no line to parse and are sent as &HFF, &HFF.
                        If Pos1 = -1 Then
                            Valore1 = 255
                            Valore2 = &HFF
                        Else
                            Pos2 = InStr(Pos1 + 1, Riga, ":")
                            Valore1 = Val(Mid$(Riga, Pos1 + 1, Pos2 - Pos1))
                            Valore2 = Val(Mid$(Riga, Pos2 + 1))
                        End If
                        If Ok Then Ok = TxByteCodificato(CByte(Valore1 And &HFFS), CShort(Pagina * 2 + 0))
                        If Ok Then Ok = TxByteCodificato(CByte(Valore2 And &HFFS), CShort(Pagina * 2 + 1))
                        ' The checksum uses the raw value rotated left by one within 8 bits, then XOR
                        ' &H20. &H81 gives &H102, then &H03, then &H23.
                        Valore1 *= 2S
                        If (Valore1 And &H100S) Then
                            Valore1 += 1S
                            Valore1 -= &H100S
                        End If
                        Valore1 = Valore1 Xor &H20S
                        Valore2 *= 2S
                        If (Valore2 And &H100S) Then
                            Valore2 += 1S
                            Valore2 -= &H100S
                        End If
                        Valore2 = Valore2 Xor &H20S
                        CodControl += (Valore1 And &HFFS)
                        CodControl += (Valore2 And &HFFS)
                        Pagina += 1
                        If (Pagina And (DimBuffer / 2 - 1)) = 0 Then
                            If Ok Then
                                Ok = False
                                Try
                                    For J As Byte = 0 To Risposta.Length - 1
                                        Risposta(J) = MSComm1.ReadByte
                                    Next
                                    Ok = Risposta(0) = 1
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        If (Pagina And (DimPagina / 2 - 1)) = 0 Then
                            ' When a bank ends, Pagina goes back to 0, so the next word triggers
                            ' EraseBanco and the EOF padding can stop.
                            If (Pagina And (DimBanco / 2 - 1)) = 0 Then Pagina = 0
                            CodControl = CodControl And &HFFS
                            ' The block's byte sum, masked to 8 bits, must equal the device's reply to
                            ' &H12 plus the block base address.
                            If Ok Then Ok = InviaByte(&H12S)
                            If Ok Then Ok = SendIndirizzo(IndiceBanco)
                            If Ok Then
                                Ok = False
                                Try
                                    For J As Byte = 0 To Risposta.Length - 1
                                        Risposta(J) = MSComm1.ReadByte
                                    Next
                                    Ok = (Risposta(0) = CodControl)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        If Not Ok Then Exit Do
                    End If
                Loop
            End If
        Finally
            FileClose(1)
        End Try
        Return Ok
    End Function

    ''' <summary>
    ''' Returns False, with no events, when NomeFile is empty. When the file is present,
    ''' StartTransfer and EndTransfer are always raised as a pair around the port work.
    ''' </summary>
    Public Function UpdateFirmware(Porta As String, NomeFile As String, Optional TieniSetup As Boolean = False) As Boolean
        Dim Dimensione As Integer
        Dim Versione As Short
        Dim Risposta(0) As Byte
        Dim Aperto As Boolean
        'LETTURA DIMENSIONI FIRMWARE
        If NomeFile <> "" Then
            Dimensione = FileLen(NomeFile)
            ' Exit Function here returns the default False before any event or port activity.
            If Dimensione = 0 Then
                MsgBox("Wrong or empty file", MsgBoxStyle.Exclamation, My.Application.Info.AssemblyName)
                Exit Function
            End If

            RaiseEvent StartTransfer(CInt(Dimensione / 100.0))
            Aperto = ApriComunicazione(Porta)
            Try
                If Not Aperto Then RaiseEvent Errore(ErrCode.ERRTX)
                If Aperto Then
                    Versione = GetVersione()
                    Aperto = Versione > 0
                End If
                If Aperto Then
                    ' With bit &H80 clear, the user is asked to restart the device. Cancelling sets
                    ' Versione to 0, which skips the transfer and raises no error. Pressing OK reads
                    ' the version again from the restarted device.
                    If (Versione And &H80S) = 0 Then
                        If Not (MsgBox("Switch on instrument while pressing R and UP", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, My.Application.Info.AssemblyName) = vbOK) Then Versione = 0 Else Versione = GetVersione()
                    End If
                End If
                'il programma gira ancora
                If Aperto Then
                    If (Versione And &H80S) Then
                        'qua trasmetto il file
                        ByteTrasferiti = 0
                        Try
                            ' Discards one pending byte, then re-queries the version and ignores
                            ' the result; the Versione read earlier still selects the sizes and
                            ' header.
                            For J As Byte = 0 To Risposta.Length - 1
                                Risposta(J) = MSComm1.ReadByte
                            Next
                        Catch ex As Exception
                        End Try
                        GetVersione()
                        ' A failure in this first pass skips the ERRFALLITO event below; only
                        ' EndTransfer(False) reports it.
                        Aperto = ScriviFirmware(Versione, NomeFile, False)
                        If Aperto Then
                            Try
                                For J As Byte = 0 To Risposta.Length - 1
                                    Risposta(J) = MSComm1.ReadByte
                                Next
                            Catch ex As Exception
                            End Try
                            GetVersione()
                            ' The second pass writes the 2048 bank last, after every higher bank
                            ' has been written.
                            Aperto = ScriviFirmware(Versione, NomeFile, True)

                            ' Byte &HC must be answered with 1 for the update to count as successful.
                            If Aperto Then Aperto = InviaByte(&HCS)
                            If Aperto Then
                                Aperto = False
                                Try
                                    For J As Byte = 0 To Risposta.Length - 1
                                        Risposta(J) = MSComm1.ReadByte
                                    Next
                                    Aperto = Risposta(0) = 1
                                Catch ex As Exception
                                End Try
                            End If
                            If Not Aperto Then
                                RaiseEvent Errore(ErrCode.ERRFALLITO)
                            End If
                        End If
                    Else
                        ' Versione 0 here means the user cancelled, so no error event is raised.
                        If (Versione > 0) Then RaiseEvent Errore(ErrCode.ERRNOCOMPAT)
                    End If
                Else
                    'usare internaalmente nessuna notifica all'utente

                End If
            Finally
                ' The port is closed on every path that opened it, also when reading the file
                ' throws, before EndTransfer reports the outcome.
                ChiudiComunicazione()
            End Try
            RaiseEvent EndTransfer(Aperto)

        End If
        Return Aperto
    End Function


End Class
