' STAND-IN for the press-controller instrument, which is a device and is not rebuilt here. It
' answers the program's requests from what it receives and what it holds. socat joins its standard
' input and output to a pseudo-terminal that the program opens as its serial port (see
' ../instrument.sh); it prints one line on standard error for each thing it stores.
'
' Options (each followed by a number, 0x for hexadecimal): --level (extension level, 4),
' --protocol (0x28), --inputs (8), --outputs (8), --user (user password, 0), --config
' (configuration password, 9724), --boot (boot loader version, 0x81: 0x81, 0x8E, 0x90 or 0x94).
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading

Module Instrument
    ''' <summary>
    ''' A frame is dropped when its bytes stop for this long; the program sends a frame's bytes at
    ''' most a few milliseconds apart and waits 50 ms for each reply byte.
    ''' </summary>
    Private Const Silenzio As Integer = 40

    Private ReadOnly Ricevuti As New BlockingCollection(Of Integer)
    Private Uscita As Stream

    Private Livello As Integer = 4
    Private Protocollo As Integer = &H28
    Private NumInput As Integer = 8
    Private NumOutput As Integer = 8
    Private VersioneBoot As Integer = &H81
    Private ReadOnly Password As New Dictionary(Of Integer, Integer) From {{1, 0}, {2, 9724}}
    ''' <summary>Text memory status: 1 ready while writing, 0 idle.</summary>
    Private StatoTesto As Integer
    Private ReadOnly Testo As New List(Of Byte)
    ''' <summary>Program memory written in boot mode; a byte never erased or written reads 0.</summary>
    Private ReadOnly Memoria As New Dictionary(Of Integer, Integer)
    Private ReadOnly Parole As New SortedSet(Of Integer)

    Sub Main(args() As String)
        For i = 0 To args.Length - 2 Step 2
            Dim v As Integer = CInt(If(args(i + 1).StartsWith("0x"), Convert.ToInt32(args(i + 1).Substring(2), 16), args(i + 1)))
            Select Case args(i)
                Case "--level" : Livello = v
                Case "--protocol" : Protocollo = v
                Case "--inputs" : NumInput = v
                Case "--outputs" : NumOutput = v
                Case "--user" : Password(1) = v
                Case "--config" : Password(2) = v
                Case "--boot" : VersioneBoot = v
            End Select
        Next
        Uscita = Console.OpenStandardOutput()
        Dim Ingresso As Stream = Console.OpenStandardInput()
        Dim Lettore As New Thread(Sub()
                                      Dim b As Integer = Ingresso.ReadByte()
                                      Do While b >= 0
                                          Ricevuti.Add(b)
                                          b = Ingresso.ReadByte()
                                      Loop
                                      Ricevuti.CompleteAdding()
                                  End Sub)
        Lettore.IsBackground = True
        Lettore.Start()
        Scrivi("instrument ready: level " & Livello & ", protocol 0x" & Hex(Protocollo) & ", " & NumInput & " inputs, " & NumOutput & " outputs, boot version 0x" & Hex(VersioneBoot))

        Dim Boot As Boolean = False
        Try
            Do
                If Boot Then Boot = ComandoBoot() Else Boot = Frame()
            Loop
        Catch ex As EndOfStreamException
        End Try
    End Sub

    Private Sub Scrivi(Riga As String)
        Console.Error.WriteLine(Riga)
    End Sub

    ''' <summary>
    ''' The next byte received, or -1 when none comes within Attesa milliseconds.
    ''' </summary>
    Private Function Leggi(Attesa As Integer) As Integer
        Dim b As Integer
        If Ricevuti.TryTake(b, Attesa) Then Return b
        If Ricevuti.IsCompleted Then Throw New EndOfStreamException()
        Return -1
    End Function

    Private Sub Invia(ParamArray Dati() As Integer)
        Dim Buffer(Dati.Length - 1) As Byte
        For i = 0 To Dati.Length - 1
            Buffer(i) = CByte(Dati(i) And &HFF)
        Next
        Uscita.Write(Buffer, 0, Buffer.Length)
        Uscita.Flush()
    End Sub

    ''' <summary>
    ''' Low byte of the sum, with 0 sent as 1: the frame checksum of both sides.
    ''' </summary>
    Private Function CheckSum(Dati As IEnumerable(Of Integer)) As Integer
        Dim Somma As Integer = Dati.Sum() And &HFF
        Return If(Somma = 0, 1, Somma)
    End Function

    ''' <summary>
    ''' Sends a reply frame: length (payload count + 1), payload, checksum.
    ''' </summary>
    Private Sub Rispondi(ParamArray Payload() As Integer)
        Dim Dati As New List(Of Integer) From {Payload.Length + 1}
        Dati.AddRange(Payload)
        Dati.Add(CheckSum(Dati))
        Invia(Dati.ToArray())
    End Sub

    ''' <summary>
    ''' Reads one request frame and answers it. A wrong checksum gets no answer, and a frame cut off
    ''' by silence is dropped. Returns True when the request put the instrument in boot mode.
    ''' </summary>
    Private Function Frame() As Boolean
        Dim Dati As New List(Of Integer) From {Leggi(Timeout.Infinite)}
        For i = 1 To Dati(0)
            Dim b As Integer = Leggi(Silenzio)
            If b < 0 Then Return False
            Dati.Add(b)
        Next
        If Dati.Count < 3 OrElse CheckSum(Dati.Take(Dati.Count - 1)) <> Dati(Dati.Count - 1) Then Return False
        Return Comando(Dati.GetRange(1, Dati.Count - 2).ToArray())
    End Function

    Private Function Comando(p() As Integer) As Boolean
        Dim Parametro = Function(i As Integer) If(i < p.Length, p(i), 0)
        Select Case p(0)
            Case &H1
                Rispondi(Livello, Protocollo)
            Case &H15
                Rispondi(1, &H0, &H40, 0, NumInput, NumOutput)
            Case &H4
                Scrivi("input " & Parametro(1) & ": function " & Parametro(2) & ", index " & Parametro(3))
                Rispondi(1)
            Case &H5
                If Parametro(1) = &HA5 Then
                    Scrivi("configuration address " & Parametro(2) & " = " & Parametro(3))
                Else
                    Scrivi("output " & Parametro(1) & ": function " & Parametro(2) & ", index " & Parametro(3))
                End If
                Rispondi(1)
            Case &H6
                TestoMenu(Parametro)
            Case &H7
                Scrivi("end of setup")
                Rispondi(1)
            Case &HF
                Rispondi(1)
                If Parametro(1) = 34 And Parametro(2) = 167 Then
                    Scrivi("reset into boot mode")
                    Return True
                End If
                Scrivi("reset")
            Case &H13
                Dim Valore As Integer = 0
                Password.TryGetValue(Parametro(1), Valore)
                Rispondi(Sfida(Valore, Parametro(2)))
            Case &H14
                Password(Parametro(1)) = Parametro(2) + Parametro(3) * 256
                Scrivi("password " & Parametro(1) & " = " & Password(Parametro(1)))
                Rispondi(1)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Command 6, the text memory: 2 enters write mode, 1 reads the status, 3 starts the text,
    ''' 4 stores one byte, 5 flushes a block, 6 with A5 55 AA 00 closes.
    ''' </summary>
    Private Sub TestoMenu(Parametro As Func(Of Integer, Integer))
        Select Case Parametro(1)
            Case 1
                Rispondi(StatoTesto)
                Return
            Case 2
                StatoTesto = 1
                Testo.Clear()
            Case 4
                If StatoTesto <> 1 Then Return
                Testo.Add(CByte(Parametro(2)))
            Case 6
                If Not (Parametro(2) = &HA5 And Parametro(3) = &H55 And Parametro(4) = &HAA And Parametro(5) = 0) Then Return
                StatoTesto = 0
                Scrivi("text memory: " & Testo.Count & " bytes: " & New String(Testo.Select(Function(b) If(b >= 32 And b < 127, ChrW(b), "."c)).ToArray()))
        End Select
        Rispondi(1)
    End Sub

    Private Function Ruota(Valore As Integer) As Integer
        Return ((Valore << 1) Or (Valore >> 7)) And &HFF
    End Function

    ''' <summary>
    ''' The two bytes that answer a password challenge, worked out from the password held.
    ''' </summary>
    Private Function Sfida(Valore As Integer, Casuale As Integer) As Integer()
        Dim Codice As Integer = Ruota(Casuale)
        Dim Basso As Integer = (Valore And &HFF) Xor (Codice And &HF0)
        Basso = (((Basso And &HF) << 4) Or (Basso >> 4)) Xor 8
        Dim Alto As Integer = Ruota(((Valore >> 8) And &HFF) Xor (Codice And &H7) Xor &H10)
        Return {Basso, Alto}
    End Function

    ''' <summary>
    ''' The boot loader's three address bytes, low first; -1 when they do not all come.
    ''' </summary>
    Private Function Indirizzo() As Integer
        Dim Valore As Integer = 0
        For i = 0 To 2
            Dim b As Integer = Leggi(Silenzio)
            If b < 0 Then Return -1
            Valore = Valore Or (b << (8 * i))
        Next
        Return Valore
    End Function

    ''' <summary>
    ''' One boot loader command, unframed. Returns False once the update is done (0x0C), which
    ''' brings back the framed protocol.
    ''' </summary>
    Private Function ComandoBoot() As Boolean
        Dim DimBuffer As Integer = If(VersioneBoot = &H81 Or VersioneBoot = &H90, 32, 8)
        Dim Cella = Function(a As Integer) If(Memoria.ContainsKey(a), Memoria(a), 0)
        Dim Comando As Integer = Leggi(Timeout.Infinite)
        Select Case Comando
            Case 10
                Invia(VersioneBoot)
            Case 14, &H12, &H10
                Dim Base As Integer = Indirizzo()
                If Base < 0 Then Return True
                Invia(1)
                If Comando = 14 Then
                    For i = 0 To 63
                        Memoria(Base + i) = &HFF
                    Next
                    Invia(1)
                ElseIf Comando = &H12 Then
                    Dim Somma As Integer = 0
                    For i = 0 To DimBuffer - 1
                        Somma += Ruota(Cella(Base + i)) Xor &H20
                    Next
                    Invia(Somma)
                Else
                    For i = 0 To DimBuffer - 1
                        Dim b As Integer = Leggi(Silenzio)
                        If b < 0 Then Return True
                        b = Ruota(b Xor &H4)
                        If ((8 - i) And 2) = 0 Then b = b Xor &H40
                        Memoria(Base + i) = b
                        Parole.Add(Base + i - (i Mod 2))
                    Next
                    Invia(1)
                End If
            Case &HC
                Invia(1)
                For Each a In Parole
                    Scrivi(a & ":" & Cella(a) & ":" & Cella(a + 1))
                Next
                Scrivi("firmware written: " & Parole.Count & " words")
                Parole.Clear()
                Return False
        End Select
        Return True
    End Function
End Module
