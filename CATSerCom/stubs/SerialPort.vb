' Stand-in for the serial port and the devices on it, compiled into CAT.SerCom only where the OS is
' not Windows: Mono's SerialPort cannot serve RS232Base there. It declares System.IO.Ports.SerialPort
' (with only the members RS232Base and RS232 use) and My.Computer.Ports; a type declared in the
' compilation wins over System.dll's, so on Windows nothing changes.
'
' The devices are configured by the environment variable SERCOM_DEVICES, read at each Open and
' GetPortNames: entries separated by ";", each "COM<n>,<baud>,<address>,<name>" with an optional
' fifth field "extended" or "aux=<address>". Every byte written comes back at once (the bus echo).
' After a CR, each device on the port at the port's baud rate whose address equals the line's first
' part, or every device when that part is 0, answers "<address>,<CMD>,<code>[,<params>]" + CR.
' A device marked aux=A sits on the AUX port of device A and gets the codes A receives by WC1 and
' WC5; A hands its echo and answers back as "A,AUX,OK,CD,<code>[,<code>...]" lines.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text
Imports System.Threading

Namespace Global.System.IO.Ports

    Friend Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Friend Delegate Sub SerialDataReceivedEventHandler(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)

    Friend Class SerialPort
        Inherits Component

        Private Shared ReadOnly openPorts As New Dictionary(Of String, SerialPort)(StringComparer.OrdinalIgnoreCase)

        Private ReadOnly gate As New Object()
        Private ReadOnly input As New List(Of Byte)()
        Private ReadOnly lineFromHost As New StringBuilder()
        Private devices As List(Of StandIn.SerialDevice)
        Private written As Long
        Private _isOpen As Boolean

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property NewLine As String = vbLf
        Public Property ReadTimeout As Integer = -1
        Public Property WriteTimeout As Integer = -1
        Public Property ReceivedBytesThreshold As Integer = 1

        Public Event DataReceived As SerialDataReceivedEventHandler

        Public Shared Function GetPortNames() As String()
            Dim names As New List(Of String)()
            For Each device As StandIn.SerialDevice In StandIn.SerialDevices.Configured()
                If Not names.Contains(device.PortName) Then names.Add(device.PortName)
            Next
            names.Sort(Function(a, b) CInt(a.Substring(3)).CompareTo(CInt(b.Substring(3))))
            Return names.ToArray()
        End Function

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return _isOpen
            End Get
        End Property

        Public Sub Open()
            If _isOpen Then Throw New InvalidOperationException("The port is already open.")
            Dim onPort As List(Of StandIn.SerialDevice) = StandIn.SerialDevices.Configured().FindAll(Function(d) String.Equals(d.PortName, PortName, StringComparison.OrdinalIgnoreCase))
            If onPort.Count = 0 Then Throw New IOException("The port '" & PortName & "' does not exist.")
            SyncLock openPorts
                If openPorts.ContainsKey(PortName) Then Throw New UnauthorizedAccessException("Access to the port '" & PortName & "' is denied.")
                openPorts(PortName) = Me
            End SyncLock
            devices = onPort
            SyncLock gate
                input.Clear()
                lineFromHost.Length = 0
                _isOpen = True
            End SyncLock
            Dim dispatcher As New Thread(AddressOf Dispatch)
            dispatcher.IsBackground = True
            dispatcher.Start()
        End Sub

        Public Sub Close()
            If Not _isOpen Then Return
            SyncLock openPorts
                openPorts.Remove(PortName)
            End SyncLock
            SyncLock gate
                _isOpen = False
                input.Clear()
                Monitor.PulseAll(gate)
            End SyncLock
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock gate
                    CheckOpen()
                    Return input.Count
                End SyncLock
            End Get
        End Property

        Public Function ReadLine() As String
            SyncLock gate
                Dim deadline As Integer = Environment.TickCount + ReadTimeout
                Do
                    CheckOpen()
                    Dim text As String = Encoding.ASCII.GetString(input.ToArray())
                    Dim index As Integer = text.IndexOf(NewLine, StringComparison.Ordinal)
                    If index >= 0 Then
                        input.RemoveRange(0, index + NewLine.Length)
                        Return text.Substring(0, index)
                    End If
                    WaitForInput(deadline)
                Loop
            End SyncLock
        End Function

        Public Function ReadByte() As Integer
            SyncLock gate
                Dim deadline As Integer = Environment.TickCount + ReadTimeout
                Do
                    CheckOpen()
                    If input.Count > 0 Then
                        Dim value As Byte = input(0)
                        input.RemoveAt(0)
                        Return value
                    End If
                    WaitForInput(deadline)
                Loop
            End SyncLock
        End Function

        Public Sub Write(ByVal text As String)
            Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
            Write(bytes, 0, bytes.Length)
        End Sub

        Public Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            SyncLock gate
                CheckOpen()
                For i As Integer = offset To offset + count - 1
                    ' The bus echo comes first, then the answers of the devices to a finished line.
                    Receive(New Byte() {buffer(i)})
                    If buffer(i) = 13 Then
                        Dim line As String = lineFromHost.ToString()
                        lineFromHost.Length = 0
                        For Each answer As String In StandIn.SerialDevices.Answer(devices, BaudRate, line)
                            Receive(Encoding.ASCII.GetBytes(answer & vbCr))
                        Next
                    Else
                        lineFromHost.Append(ChrW(buffer(i)))
                    End If
                Next
            End SyncLock
        End Sub

        Public Sub DiscardInBuffer()
            SyncLock gate
                CheckOpen()
                input.Clear()
            End SyncLock
        End Sub

        Public Sub DiscardOutBuffer()
            SyncLock gate
                CheckOpen()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Bytes a device sends to the host.
        ''' </summary>
        Friend Sub Receive(ByVal bytes As Byte())
            SyncLock gate
                If Not _isOpen Then Return
                input.AddRange(bytes)
                written += 1
                Monitor.PulseAll(gate)
            End SyncLock
        End Sub

        Friend Shared Function OpenPort(ByVal portName As String) As SerialPort
            SyncLock openPorts
                Dim port As SerialPort = Nothing
                openPorts.TryGetValue(portName, port)
                Return port
            End SyncLock
        End Function

        Private Sub CheckOpen()
            If Not _isOpen Then Throw New InvalidOperationException("The port is closed.")
        End Sub

        Private Sub WaitForInput(ByVal deadline As Integer)
            Dim remaining As Integer = deadline - Environment.TickCount
            If ReadTimeout >= 0 AndAlso remaining <= 0 Then Throw New TimeoutException("The operation has timed out.")
            Monitor.Wait(gate, If(ReadTimeout < 0, Timeout.Infinite, remaining))
        End Sub

        ''' <summary>
        ''' Raises DataReceived from its own thread, one at a time, after each arrival that leaves at
        ''' least ReceivedBytesThreshold bytes unread.
        ''' </summary>
        Private Sub Dispatch()
            Dim seen As Long = -1
            Do
                SyncLock gate
                    While _isOpen AndAlso (input.Count < ReceivedBytesThreshold OrElse written = seen)
                        Monitor.Wait(gate)
                    End While
                    If Not _isOpen Then Return
                    seen = written
                End SyncLock
                RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs())
            Loop
        End Sub
    End Class

End Namespace

Namespace Global.Microsoft.VisualBasic.Devices

    ''' <summary>
    ''' My.Computer with only Ports, listing the stand-in's ports.
    ''' </summary>
    Friend Class Computer
        Private ReadOnly _ports As New Ports()

        Public ReadOnly Property Ports As Ports
            Get
                Return _ports
            End Get
        End Property
    End Class

    Friend Class Ports
        Public ReadOnly Property SerialPortNames As ReadOnlyCollection(Of String)
            Get
                Return New ReadOnlyCollection(Of String)(System.IO.Ports.SerialPort.GetPortNames())
            End Get
        End Property
    End Class

End Namespace

Namespace Global.StandIn

    Friend Class SerialDevice
        Public PortName As String
        Public BaudRate As Integer
        Public Address As Integer
        Public Name As String
        Public Extended As Boolean
        ''' <summary>
        ''' The address of the device on whose AUX port this one sits, or -1.
        ''' </summary>
        Public AuxOf As Integer = -1
        ''' <summary>
        ''' What an AUX device has received since its last CR.
        ''' </summary>
        Public ReadOnly PendingLine As New StringBuilder()
    End Class

    ''' <summary>
    ''' The configured stand-in devices. Notify is public so that a test or an example can make a
    ''' device report something unasked.
    ''' </summary>
    Public Class SerialDevices

        ''' <summary>
        ''' Makes the device with this address on this port send "&lt;address&gt;,&lt;report&gt;",
        ''' e.g. report "MEA,OK,RDY". Returns False when no such device is configured or the port
        ''' is not open.
        ''' </summary>
        Public Shared Function Notify(ByVal portName As String, ByVal address As Integer, ByVal report As String) As Boolean
            Dim port As System.IO.Ports.SerialPort = System.IO.Ports.SerialPort.OpenPort(portName)
            If port Is Nothing OrElse Not Configured().Exists(Function(d) d.Address = address AndAlso String.Equals(d.PortName, portName, StringComparison.OrdinalIgnoreCase)) Then Return False
            port.Receive(Encoding.ASCII.GetBytes(CStr(address) & "," & report & vbCr))
            Return True
        End Function

        Friend Shared Function Configured() As List(Of SerialDevice)
            Dim list As New List(Of SerialDevice)()
            Dim setting As String = Environment.GetEnvironmentVariable("SERCOM_DEVICES")
            If String.IsNullOrEmpty(setting) Then Return list
            For Each entry As String In setting.Split(";"c)
                Dim fields() As String = entry.Trim().Split(","c)
                If fields.Length < 4 Then Continue For
                Dim device As New SerialDevice With {.PortName = fields(0).Trim().ToUpperInvariant(), .BaudRate = CInt(fields(1)), .Address = CInt(fields(2)), .Name = fields(3).Trim()}
                If fields.Length > 4 Then
                    If fields(4).Trim() = "extended" Then device.Extended = True
                    If fields(4).Trim().StartsWith("aux=") Then device.AuxOf = CInt(fields(4).Trim().Substring(4))
                End If
                list.Add(device)
            Next
            Return list
        End Function

        ''' <summary>
        ''' The lines the devices on a port send after the host's line, in the order they send them.
        ''' </summary>
        Friend Shared Function Answer(ByVal devices As List(Of SerialDevice), ByVal baudRate As Integer, ByVal line As String) As List(Of String)
            Dim answers As New List(Of String)()
            For Each device As SerialDevice In devices
                If device.AuxOf < 0 AndAlso device.BaudRate = baudRate Then
                    answers.AddRange(AnswerOf(device, devices, line))
                End If
            Next
            Return answers
        End Function

        Private Shared Function AnswerOf(ByVal device As SerialDevice, ByVal devices As List(Of SerialDevice), ByVal line As String) As List(Of String)
            Dim lines As New List(Of String)()
            Dim parts As New List(Of String)(line.Split(","c))
            Dim address As Integer
            If Not Integer.TryParse(parts(0), address) OrElse (address <> 0 AndAlso address <> device.Address) Then Return lines
            Dim code As String
            If device.Extended AndAlso parts.Count < 4 Then
                code = "PA"
            ElseIf device.Extended AndAlso parts(parts.Count - 1) <> CStr(Checksum(line.Substring(0, line.LastIndexOf(","c) + 1))) Then
                code = "CS"
            Else
                If device.Extended Then parts.RemoveRange(parts.Count - 2, 2)
                code = ReturnCode(parts)
            End If
            If code = "OK" AndAlso (parts(1) = "WC1" OrElse parts(1) = "WC5") Then
                lines.AddRange(ThroughAux(device, devices, parts.GetRange(2, parts.Count - 2)))
            End If
            Dim handshake As String = CStr(device.Address) & "," & If(parts.Count > 1, parts(1), "") & "," & code
            If code = "OK" AndAlso parts(1) = "RTY" Then handshake &= "," & device.Name
            lines.Add(handshake)
            Return lines
        End Function

        Private Shared Function ReturnCode(ByVal parts As List(Of String)) As String
            Dim parameterCount As Integer = parts.Count - 2
            Select Case If(parts.Count > 1, parts(1), "")
                Case "RTY", "WC1", "WCB"
                    Return If(parameterCount = 1, "OK", "PA")
                Case "WC5"
                    Return If(parameterCount = 5, "OK", "PA")
                Case Else
                    Return "UC"
            End Select
        End Function

        ''' <summary>
        ''' Hands the codes to the devices on this device's AUX port: their echo of the codes, and at
        ''' a CR their answers, come back as CD lines of this device.
        ''' </summary>
        Private Shared Function ThroughAux(ByVal device As SerialDevice, ByVal devices As List(Of SerialDevice), ByVal codes As List(Of String)) As List(Of String)
            Dim lines As New List(Of String)()
            Dim onAux As List(Of SerialDevice) = devices.FindAll(Function(d) d.AuxOf = device.Address)
            If onAux.Count = 0 Then Return lines
            Dim prefix As String = CStr(device.Address) & ",AUX,OK,CD,"
            lines.Add(prefix & String.Join(",", codes.ToArray()))
            For Each code As String In codes
                If code = "13" Then
                    For Each auxDevice As SerialDevice In onAux
                        For Each answer As String In AnswerOf(auxDevice, devices, auxDevice.PendingLine.ToString())
                            Dim answerCodes As New List(Of String)()
                            For Each character As Byte In Encoding.ASCII.GetBytes(answer & vbCr)
                                answerCodes.Add(CStr(character))
                            Next
                            lines.Add(prefix & String.Join(",", answerCodes.ToArray()))
                        Next
                        auxDevice.PendingLine.Length = 0
                    Next
                ElseIf Integer.TryParse(code, Nothing) Then
                    For Each auxDevice As SerialDevice In onAux
                        auxDevice.PendingLine.Append(ChrW(CInt(code)))
                    Next
                End If
            Next
            Return lines
        End Function

        Private Shared Function Checksum(ByVal text As String) As Integer
            Dim sum As Integer
            For Each character As Char In text
                sum += AscW(character)
            Next
            Return sum And 511
        End Function
    End Class

End Namespace
