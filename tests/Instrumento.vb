Imports System.IO

''' <summary>
''' The far end of a serial port for the tests: socat makes a pseudo-terminal whose link the
''' program opens as its port, with the instrument stand-in of stubs/Instrument behind it, or with
''' nothing that answers (Muto). Every line the stand-in prints is kept in Righe.
''' </summary>
Public Class Instrumento
    Implements IDisposable

    Public ReadOnly Porta As String
    Private ReadOnly Socat As Process
    Private ReadOnly _righe As New List(Of String)

    Public Shared ReadOnly Property Radice As String
        Get
            Dim Cartella As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(Cartella, "stubs", "instrument.sh"))
                Cartella = Path.GetDirectoryName(Cartella.TrimEnd("/"c))
            Loop
            Return Cartella
        End Get
    End Property

    Public Sub New(Porta As String, Optional Opzioni As String = "", Optional Muto As Boolean = False)
        Me.Porta = Porta
        File.Delete(Porta)
        Dim Lontano As String = If(Muto, "OPEN:/dev/null", """EXEC:mono " & Radice & "/stubs/Instrument/bin/Debug/net48/Instrument.exe " & Opzioni & """")
        Dim Info As New ProcessStartInfo("socat", If(Muto, "-u ", "") & "pty,raw,echo=0,link=" & Porta & " " & Lontano) With {
            .UseShellExecute = False, .RedirectStandardError = True}
        Socat = Process.Start(Info)
        AddHandler Socat.ErrorDataReceived, Sub(s, e)
                                                 If e.Data IsNot Nothing Then SyncLock _righe : _righe.Add(e.Data) : End SyncLock
                                             End Sub
        Socat.BeginErrorReadLine()
        Dim Fine As Date = Now.AddSeconds(20)
        Do Until File.Exists(Porta) AndAlso (Muto OrElse Attendi("instrument ready", 0)) OrElse Now > Fine
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' A CCheckPoint4 with this port open and the configuration read, as FMain starts every
    ''' instrument job.
    ''' </summary>
    Public Function Collega() As CCheckPoint4
        Dim CP4 As New CCheckPoint4
        Assert.True(CP4.ApriComunicazione(Porta))
        Assert.True(CP4.LeggiConfigurazione())
        Return CP4
    End Function

    Public ReadOnly Property Righe As List(Of String)
        Get
            SyncLock _righe
                Return New List(Of String)(_righe)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Waits up to Millisecondi for a line that holds Testo, since the lines arrive on their own.
    ''' </summary>
    Public Function Attendi(Testo As String, Optional Millisecondi As Integer = 2000) As Boolean
        Dim Fine As Date = Now.AddMilliseconds(Millisecondi)
        Do
            If Righe.Exists(Function(r) r.Contains(Testo)) Then Return True
            If Now >= Fine Then Return False
            Threading.Thread.Sleep(20)
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Socat.HasExited Then Socat.Kill()
        Socat.WaitForExit()
        File.Delete(Porta)
    End Sub
End Class
