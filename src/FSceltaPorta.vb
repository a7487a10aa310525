''' <summary>
''' The port dialog that FMain shows before talking to the instrument: FSettings' list of serial
''' ports, with the kinds of port the caller asks for. CCheckPoint4 drives a SerialPort, so the list
''' stays the serial ports whatever the flags say.
''' </summary>
Public Class FSceltaPorta
    Inherits FSettings

    Public PortaEthernet As Boolean
    Public PortaUSB As Boolean
    Public PortaSeriale As Boolean
End Class
