' Drives a line-based serial protocol to one or more addressed devices through a COM-visible
' component. Settings live in RS232XmlHelperClass and are loaded from or saved to the registry or
' XML. RS232BaseNew reports each received line through OnCommLine, and WriteIntoQueues sorts it
' into queueStd, the per-address queueRDY and bufferERR, or queueAux. The SendCmdAndGetHS_*
' methods build on SendCommand and ReadLineFromBufferCOM: they write a command, match its echo,
' collect up to NumberOfDevices answers and retry once. Most public calls serialize on SyncLock
' Me, and the Break flag cuts their waits short.
Option Strict On
Option Explicit On

Imports System.Threading
Imports System.ComponentModel
Imports System.Text
Imports System.Timers
Imports System.Xml.Serialization
Imports System.IO


''' <summary>
''' The three GUIDs are the class, interface and events identifiers the COM wrapper is registered
''' under. They repeat ClassId, InterfaceId and EventsId below, so both places must change together,
''' and changing them detaches clients already bound to the old identifiers.
''' </summary>
<ComClass("A90516D1-8A33-4692-8963-3BA8FA0ACFED", "E75953E9-9FFE-4d55-AC35-13C6DB75220F", "6DD927A1-1C9D-4396-8523-15BDBE53D923")> _
<DebuggerDisplay("RS232"), DefaultEvent("AnswerFromCOM"), ToolboxBitmap(GetType(RS232)), Description("RS232 Bitmap")> _
Public Class RS232
    Inherits Component

#Region "ComVisible Attributes"
    Public Const ClassId As String = "A90516D1-8A33-4692-8963-3BA8FA0ACFED"
    Public Const InterfaceId As String = "E75953E9-9FFE-4d55-AC35-13C6DB75220F"
    Public Const EventsId As String = "6DD927A1-1C9D-4396-8523-15BDBE53D923"
#End Region

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The port object and the settings holder are created before any property can be read, because
    ''' almost every property forwards to one of them. All 256 queueRDY slots are filled here, so
    ''' WriteIntoQueues and the readiness checks can index any address from 0 to 255 without a null
    ''' check.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Component Designer.
        InitializeComponent()

        Me.RS232BaseNew = New RS232Base()
        Me._RS232XmlHelperClass = New RS232XmlHelperClass()

        'Add any initialization after the InitializeComponent() call
        For i As Integer = 0 To Me.queueRDY.Length - 1
            Me.queueRDY(i) = New Queue()
        Next
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor with MyClass.New so the setup runs once. Adding the
    ''' component to the container makes the container dispose it.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        container.Add(Me)
    End Sub

#Region "New adding property"
    ''' <summary>
    ''' Only the form reference is stored, even though the parameter is ByRef. That form later
    ''' decides how Delay waits: on its thread Delay pumps messages, and elsewhere it only sleeps.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer, ByRef externalForm As System.Windows.Forms.Form)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        container.Add(Me)

        Me._ExternalForm = externalForm
    End Sub
#End Region

    ''' <summary>
    ''' Break is set first so that every wait loop polling it ends early. The data window gets its
    ''' isDisposing flag before Close. The 10 ms sleep gives loops that poll Break in 1 to 10 ms
    ''' steps a chance to leave before the port object is disposed beneath them.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Dipose!
            Break = True
            If Not components Is Nothing Then
                components.Dispose()
            End If
            If Not Me.RS232DataForm Is Nothing Then
                If Not Me.RS232DataForm.IsDisposed Then
                    Me.RS232DataForm.isDisposing = True
                    Me.RS232DataForm.Close()
                End If
            End If
            If Not Me.RS232Settings1 Is Nothing Then
                If Not Me.RS232Settings1.IsDisposed Then
                    Me.RS232Settings1.Dispose()
                End If
            End If
            If Not Me.RS232BaseNew Is Nothing Then
                Thread.Sleep(10)
                Me.RS232BaseNew.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'RS232
        '

    End Sub

#Region " Variables and Eventhandlers "
    ' *********************************************************
    ' *                                                       *
    ' *              Variables and Eventhandlers              *
    ' *                                                       *
    ' *********************************************************

#Region "New adding property"
    ''' <summary>
    ''' When this is Nothing, or when a call arrives from another thread, Delay and DelayUnbreakable
    ''' only sleep and pump no messages.
    ''' </summary>
    Friend WithEvents _ExternalForm As Form
#End Region

    ''' <summary>
    ''' Starts True so the first UpdateAuxBaudRate call sends the AUX rate even if AuxBaudRate was
    ''' never assigned.
    ''' </summary>
    Private auxBaudRateChanged As Boolean = True

    ''' <summary>
    ''' One queue per slave address from 0 to 255, holding the RDY lines from that address. Each
    ''' readiness check consumes one entry. Unlike queueStd and queueAux, these queues are not
    ''' wrapped as synchronized.
    ''' </summary>
    Friend queueRDY(255) As Queue
    ''' <summary>
    ''' queueAux holds single tunneled characters, queueStd holds whole lines, and queueChar holds
    ''' raw bytes. queueAux and queueStd are synchronized, because readers dequeue while the port's
    ''' thread enqueues; each call locks the same SyncRoot as the SyncLock blocks below.
    ''' </summary>
    Friend queueAux As Queue = Queue.Synchronized(New Queue())
    Friend queueStd As Queue = Queue.Synchronized(New Queue())
    ''' <summary>
    ''' This plain queue is only touched inside SyncLock on its SyncRoot, both in the raw-byte
    ''' handler and in ClearBufferOfRawData.
    ''' </summary>
    Friend queueChar As New Queue()

    ''' <summary>
    ''' Holds the exact text last handed to SendCommand, without the CR and including any protocol
    ''' extension. The exception messages read it through GetLastSentCommand.
    ''' </summary>
    Friend _lastCommand As String
    ''' <summary>
    ''' Holds the last complete line received, echoes included, and is overwritten on every
    ''' OnCommLine event.
    ''' </summary>
    Friend _lastAnswer As String

    ''' <summary>
    ''' One flag per slave address, set when an ERR line arrives from that address. The readiness
    ''' checks clear it and then throw SlaveAddressErrException, so each ERR is reported once.
    ''' </summary>
    Friend bufferERR(255) As Boolean

    ''' <summary>
    ''' The port wrapper. Its OnCommLine and OnCommRawDataByte events feed the queues below, and its
    ''' ReadTimeout is changed by the Break setter.
    ''' </summary>
    Friend WithEvents RS232BaseNew As RS232Base

    Public WithEvents RS232DataForm As RS232Data

    ''' <summary>
    ''' Recreated on every SettingsShowDialog call and disposed in Dispose if it is still open.
    ''' </summary>
    Friend RS232Settings1 As RS232Settings

    ''' <summary>
    ''' Almost every public property reads and writes this holder. ReadRS232SettingsFromXML replaces
    ''' the whole object, so a reference to the old holder kept elsewhere goes stale.
    ''' </summary>
    Friend _RS232XmlHelperClass As RS232XmlHelperClass

    ' Variables for all Methods    
    Private _sendCommandDelayTime As Integer
    ''' <summary>
    ''' With True, SendCmdAndGetHS_All starts counting at 0 and gets two attempts. With False it
    ''' starts at 1, so a single failure goes straight to SendCmdErrorHandling.
    ''' </summary>
    Private _sendRS232CommandAgainAfterIncorrectAnswer As Boolean = True

    ' Delegates and Events
    Public Delegate Sub ComCommunicationDataEventHandler(ByVal data As String)
    ''' <summary>
    ''' Raised before each write with the command text without the CR. For SendRawData it is raised
    ''' with the byte's decimal text, even when Break skipped the write.
    ''' </summary>
    Public Event SendingToCOM As ComCommunicationDataEventHandler
    ''' <summary>
    ''' Raised for every received line, echoes included, after the line has been sorted into the
    ''' queues. A handler can therefore already see it queued.
    ''' </summary>
    Public Event AnswerFromCOM As ComCommunicationDataEventHandler

    Public Delegate Sub RawDataFromCOMEventHandler(ByVal dataByte As Byte)
    ''' <summary>
    ''' Raised once per received raw byte, after the byte has been enqueued in queueChar.
    ''' </summary>
    Public Event RawDataFromCOM As RawDataFromCOMEventHandler

    ''' <summary>
    ''' Raised with the plain command before it is split into WC5 and WC1 frames for the AUX port.
    ''' </summary>
    Public Event SendingToAux As ComCommunicationDataEventHandler

    Public Delegate Sub AuxCommunicationDataEventHandler(ByVal auxSlaveAddress As Integer, ByVal data As String)
    ''' <summary>
    ''' Raised once for each character decoded from a CD line, with that line's slave address.
    ''' </summary>
    Public Event AnswerFromAuxAsOneChar As AuxCommunicationDataEventHandler

    Public Event DataCommunicationClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    ''' <summary>
    ''' When True, AddProtocolExtension appends a running index and a checksum to every command
    ''' built here. CheckIfDeviceHasExtendedProtocol sets or clears it after probing the device.
    ''' </summary>
    Private _extendedProtocolEnabled As Boolean
    ''' <summary>
    ''' A running index shared by all extended commands. It counts 1, 2, ... up to 1000 and then
    ''' restarts at 0.
    ''' </summary>
    Private checksumIndex As Integer
#End Region

#Region " Methode: _RS232 Implementation and Properties "
    ' *********************************************************
    ' *                                                       *
    ' *              Methode: _RS232 Implementation           *
    ' *                                                       *
    ' *********************************************************

    Dim _throwRS232Exceptions As Boolean = True
    ''' <summary>
    ''' Read through the Break property by every wait loop in this class, and set by Dispose.
    ''' </summary>
    Dim _break As Boolean = False
    Dim _raiseEventsOff As Boolean = False
    ''' <summary>
    ''' Used as the registry application name by GetSetting and SaveSetting, so settings are stored
    ''' separately for each program name.
    ''' </summary>
    Dim _ProgramNameWhichUsesSerCom As String = "Unknown program name"

    <Browsable(True), DefaultValue(True), Category("Communication settings"), Description("Indicates whether a command should be send a second time if answer is incorrect.")> _
    Public Property SendRS232CommandAgainAfterIncorrectAnswer() As Boolean
        Get
            Return _sendRS232CommandAgainAfterIncorrectAnswer
        End Get
        Set(ByVal value As Boolean)
            _sendRS232CommandAgainAfterIncorrectAnswer = value
        End Set
    End Property

    ''' <summary>
    ''' The one-argument SendCommand and SendCmdAndGetHS_All pause this many milliseconds after each
    ''' write. A value of 0 skips the pause entirely.
    ''' </summary>
    <Browsable(True), DefaultValue(2000), Category("Communication settings"), Description("Indicates a delaytime (ms) after sending a command.")> _
    Public Property SendCommandDelayTime() As Integer
        Get
            Return _sendCommandDelayTime
        End Get
        Set(ByVal value As Integer)
            _sendCommandDelayTime = value
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field here. Each get and set goes straight to RS232BaseNew, so the value
    ''' lives only as long as that port object.
    ''' </summary>
    Public Property DoReadChar() As Boolean
        Get
            Return RS232BaseNew.DoReadChar
        End Get
        Set(ByVal value As Boolean)
            RS232BaseNew.DoReadChar = value
        End Set
    End Property

    <Browsable(True), DefaultValue(False), Category("Device settings"), Description("Indicates a boolean value indicating whether a checksum will be added to a sent command.")> _
    Public Property ExtendedProtocolEnabled() As Boolean
        Get
            Return _extendedProtocolEnabled
        End Get
        Set(ByVal value As Boolean)
            _extendedProtocolEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the form whose thread Delay checks. Setting Nothing makes every later Delay call
    ''' sleep without pumping messages.
    ''' </summary>
    Public WriteOnly Property ExternalForm() As System.Windows.Forms.Form
        Set(ByVal value As System.Windows.Forms.Form)
            _ExternalForm = value
        End Set
    End Property

    <Browsable(True), DefaultValue(False), Category("Device settings"), Description("Indicates if a device has an internal RS485 communication.")> _
    Public Property DeviceWithInternalRS485Communication() As Boolean
        Get
            Return _RS232XmlHelperClass.DeviceWithInternalRS485Communication
        End Get
        Set(ByVal value As Boolean)
            _RS232XmlHelperClass.DeviceWithInternalRS485Communication = value
        End Set
    End Property

    <Browsable(True), Category("Device settings"), DefaultValue(True), Description("Indicates a boolean value indicating whether a sending process can throw an RS232Exception.")> _
    Public Property ThrowRS232Exceptions() As Boolean
        Get
            Return _throwRS232Exceptions
        End Get
        Set(ByVal value As Boolean)
            _throwRS232Exceptions = value
        End Set
    End Property

    <Browsable(True), Category("Program settings"), DefaultValue("Unknown program name"), Description("Indicates the program name. Is used as a name for a registry key.")> _
    Public Property ProgramNameWhichUsesSerCom() As String
        Get
            Return _ProgramNameWhichUsesSerCom
        End Get
        Set(ByVal value As String)
            _ProgramNameWhichUsesSerCom = value
        End Set
    End Property

    ''' <summary>
    ''' An empty or null name is replaced by the default text, so the registry section
    ''' "&lt;DeviceName&gt; - RS232 Settings" always has a name.
    ''' </summary>
    <Browsable(True), Category("Device settings"), DefaultValue("SerCom - Unknown device name"), Description("Indicates the device name.")> _
    Public Property DeviceName() As String
        Get
            Return _RS232XmlHelperClass.DeviceName
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                _RS232XmlHelperClass.DeviceName = "SerCom - Unknown device name"
            Else
                _RS232XmlHelperClass.DeviceName = value
            End If
        End Set
    End Property

    <Browsable(True), Category("Device settings"), DefaultValue(""), Description("Indicates the short device name (firmware).")> _
    Public Property DeviceNameShort() As String
        Get
            Return _RS232XmlHelperClass.DeviceNameShort
        End Get
        Set(ByVal value As String)
            _RS232XmlHelperClass.DeviceNameShort = value
        End Set
    End Property

    <Browsable(True), Category("Debug settings"), DefaultValue(2000), Description("Indicates the History Depth of the Data Communication.")> _
    Public Property HistoryDepthOfDataCommunication() As Integer
        Get
            Return _RS232XmlHelperClass.HistoryDepthOfDataCommunication
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.HistoryDepthOfDataCommunication = value
        End Set
    End Property

    ''' <summary>
    ''' In this mode, a command sent to a non-zero address waits for one answer instead of
    ''' NumberOfDevices answers. The mode is stored in the holder as UniqueSlaveAddressMode.
    ''' </summary>
    <Browsable(True), Category("Device settings"), DefaultValue(False), Description("Indicates whether all devices have different slave addresses.")> _
    Public Property SingleSlaveAddressMode() As Boolean
        Get
            Return _RS232XmlHelperClass.UniqueSlaveAddressMode
        End Get
        Set(ByVal value As Boolean)
            _RS232XmlHelperClass.UniqueSlaveAddressMode = value
        End Set
    End Property

    <Browsable(True), Category("Time out"), DefaultValue(3000), Description("Indicates the max. time to wait for the echo reply from the device(s).")> _
    Public Property EchoTimeOut() As Integer
        Get
            Return _RS232XmlHelperClass.EchoTimeOut
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.EchoTimeOut = value
        End Set
    End Property

    <Browsable(True), Category("Time out"), DefaultValue(2000), Description("Indicates the max. time to wait for the first answer from a device.")> _
    Public Property TimeOutFirstAnswer() As Integer
        Get
            Return _RS232XmlHelperClass.TimeOutFirstAnswer
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.TimeOutFirstAnswer = value
        End Set
    End Property

    <Browsable(True), DefaultValue(3000), Category("Time out"), Description("Indicates the max. time to wait for the answer(s) from the next possible device(s) after one device has answered.")> _
    Public Property TimeOutNextAnswer() As Integer
        Get
            Return _RS232XmlHelperClass.TimeOutNextAnswer
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.TimeOutNextAnswer = value
        End Set
    End Property

    <Browsable(True), Category("Device settings"), DefaultValue(0), Description("Indicates the SlaveAddress of the device(s), which have to be controlled.")> _
    Public Property SlaveAddress() As Integer
        Get
            Return _RS232XmlHelperClass.SlaveAddress
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.SlaveAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Sets how many answers SendCmdAndGetHS_All waits for, and scales the flush counts and
    ''' timeouts in GetSlaveAddressAndNameOfDevices.
    ''' </summary>
    <Browsable(True), DefaultValue(1), Category("Device settings"), Description("Indicates the max. number of connected devices on the COM-Port")> _
    Public Property NumberOfDevices() As Integer
        Get
            Return _RS232XmlHelperClass.NumberOfDevices
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.NumberOfDevices = value
        End Set
    End Property

    ''' <summary>
    ''' The port is closed only when the number actually changes, and the next OpenCOMPort then
    ''' reopens it on the new port. Assigning the current value leaves an open port untouched.
    ''' </summary>
    <Browsable(True), DefaultValue(1), Category("Device settings"), Description("Indicates the port of the PC which the device is connected with.")> _
    Public Property COMPort() As Integer
        Get
            Return _RS232XmlHelperClass.ComPort
        End Get
        Set(ByVal value As Integer)
            If _RS232XmlHelperClass.ComPort <> value Then
                _RS232XmlHelperClass.ComPort = value
                CloseCOMPort()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like COMPort: a real change closes the port, and the new rate takes effect on the next
    ''' open.
    ''' </summary>
    <Browsable(True), DefaultValue(1200), Category("Device settings"), Description("Indicates the speed of the connection (baud rate) to the  device (in bps) at the COM-Port.")> _
    Public Property COMBaudRate() As BaudRateValue
        Get
            Return _RS232XmlHelperClass.COMBaudRate
        End Get
        Set(ByVal value As BaudRateValue)
            If _RS232XmlHelperClass.COMBaudRate <> value Then
                _RS232XmlHelperClass.COMBaudRate = value
                CloseCOMPort()
            End If
        End Set
    End Property

    <Browsable(True), DefaultValue(False), Category("Device settings"), Description("Indicates ")> _
    Public Property CmdTunnelingToAUX() As Boolean
        Get
            Return _RS232XmlHelperClass.CmdTunnelingToAUX
        End Get
        Set(ByVal value As Boolean)
            _RS232XmlHelperClass.CmdTunnelingToAUX = value
        End Set
    End Property

    <Browsable(True), DefaultValue(1), Category("Device settings"), Description("Indicates the slave address of the device(s) which are connected on the AUX-Port.")> _
    Public Property AuxSlaveAddress() As Integer
        Get
            Return _RS232XmlHelperClass.AuxSlaveAddress
        End Get
        Set(ByVal value As Integer)
            _RS232XmlHelperClass.AuxSlaveAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Only marks a pending change for UpdateAuxBaudRate. Assigning the same value again does not
    ''' clear a change that is already pending.
    ''' </summary>
    <Browsable(True), DefaultValue(1200), Category("Device settings"), Description("Indicates the speed of the connection (baud rate) to the  device(s) (in bps) at the AUX-Port.")> _
    Public Property AuxBaudRate() As BaudRateValue
        Get
            Return _RS232XmlHelperClass.AuxBaudRate
        End Get
        Set(ByVal value As BaudRateValue)
            If value <> AuxBaudRate Then
                auxBaudRateChanged = True
            End If
            _RS232XmlHelperClass.AuxBaudRate = value
        End Set
    End Property

    ''' <summary>
    ''' In XML mode, a missing file, or a read that fails with GeneralApplicationException, is
    ''' answered by writing the current settings out as the new file. In registry mode, the settings
    ''' are read with the current values as defaults and written straight back, so every key then
    ''' exists. The result is True when LookForDevice counts at least one matching device.
    ''' </summary>
    Public Function Initialize(Optional ByVal newProgramNameWhichUsesSerCom As String = "Unknown program name", Optional ByVal newDeviceName As String = "SerCom - Unknown device name", Optional ByVal newDeviceNameShort As String = "", Optional ByVal doReadRS232SettingsFromXML As Boolean = False) As Boolean
        ProgramNameWhichUsesSerCom = newProgramNameWhichUsesSerCom
        DeviceName = newDeviceName
        DeviceNameShort = newDeviceNameShort
        If doReadRS232SettingsFromXML Then
            If CheckIfRS232SettingsXMLFileExists() Then
                Try
                    ReadRS232SettingsFromXML()
                Catch ex As RS232Exception.GeneralApplicationException
                    WriteRS232SettingsIntoXML()
                End Try
            Else
                WriteRS232SettingsIntoXML()
            End If
        Else
            ReadRS232SettingsFromRegistry()
            WriteRS232SettingsIntoRegistry()
        End If
        Return LookForDevice(DeviceNameShort) <> 0
    End Function

    ''' <summary>
    ''' Follows the same settings path as Initialize but does not touch the port or search for
    ''' devices.
    ''' </summary>
    Public Sub InitializeOnlySettings(Optional ByVal newProgramNameWhichUsesSerCom As String = "Unknown program name", Optional ByVal newDeviceName As String = "SerCom - Unknown device name", Optional ByVal newDeviceNameShort As String = "", Optional ByVal doReadRS232SettingsFromXML As Boolean = False)
        ProgramNameWhichUsesSerCom = newProgramNameWhichUsesSerCom
        DeviceName = newDeviceName
        DeviceNameShort = newDeviceNameShort
        If doReadRS232SettingsFromXML Then
            If CheckIfRS232SettingsXMLFileExists() Then
                Try
                    ReadRS232SettingsFromXML()
                Catch ex As RS232Exception.GeneralApplicationException
                    WriteRS232SettingsIntoXML()
                End Try
            Else
                WriteRS232SettingsIntoXML()
            End If
        Else
            ReadRS232SettingsFromRegistry()
            WriteRS232SettingsIntoRegistry()
        End If
    End Sub

    <Obsolete("For the most cases, the method CheckIfXMLFileExists() is insufficient. Better use GetAssemblyPath(theAssemblyClass) to get your path")> _
    Public Function CheckIfRS232SettingsXMLFileExists() As Boolean
        Return File.Exists(Me.GetAssemblyPath() & "RS232Settings.xml")
    End Function

    <Obsolete("For the most cases, the method CheckIfXMLFileExists is sufficient. Be sure that you use GetAssemblyPath(theAssemblyClass) to get your path")> _
    Public Shared Function CheckIfFileExists(ByVal filePathName As String) As Boolean
        Return File.Exists(filePathName)
    End Function

    Public Shared Function CheckIfFileExists(ByVal fileName As String, ByVal theAssemblyClass As Object) As Boolean
        Return File.Exists(GetAssemblyPath(theAssemblyClass) & fileName)
    End Function

    <Obsolete("For the most cases, the method GetAssemblyPath() is insufficient. Better use GetAssemblyPath(theAssemblyClass) to get your path")> _
    Public Function GetAssemblyPath() As String
        Dim path As New StringBuilder()
        Dim currentAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(Me.GetType())
        path.Append(currentAssembly.Location)
        path.Remove(path.ToString().Length - currentAssembly.ManifestModule.Name.Length, currentAssembly.ManifestModule.Name.Length)
        Return path.ToString()
    End Function

    ''' <summary>
    ''' Works the same way, but for the assembly that defines the given object's type. This lets a
    ''' caller find files next to its own executable instead of next to this library.
    ''' </summary>
    Public Shared Function GetAssemblyPath(ByVal theAssemblyClass As Object) As String
        Dim path As New StringBuilder()
        Dim currentAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(theAssemblyClass.GetType())
        path.Append(currentAssembly.Location)
        path.Remove(path.ToString().Length - currentAssembly.ManifestModule.Name.Length, currentAssembly.ManifestModule.Name.Length)
        Return path.ToString()
    End Function

    Public Sub ReadRS232SettingsFromXML()
        ReadRS232SettingsFromXML("RS232Settings.xml")
    End Sub

    ''' <summary>
    ''' The loaded object replaces the holder, and the port is closed so the next open uses the
    ''' loaded port and rate.
    ''' </summary>
    Public Sub ReadRS232SettingsFromXML(ByVal fileName As String)
        _RS232XmlHelperClass = DirectCast(CAT.XML.ObjectXMLSerializer.Load(_RS232XmlHelperClass, Me.GetAssemblyPath() & fileName), RS232XmlHelperClass)
        CloseCOMPort()
    End Sub

    Public Sub ReadRS232SettingsFromXML(ByVal filePath As String, ByVal fileName As String)
        _RS232XmlHelperClass = DirectCast(CAT.XML.ObjectXMLSerializer.Load(_RS232XmlHelperClass, filePath & fileName), RS232XmlHelperClass)
        CloseCOMPort()
    End Sub

    Public Sub WriteRS232SettingsIntoXML()
        WriteRS232SettingsIntoXML("RS232Settings.xml")
    End Sub

    Public Sub WriteRS232SettingsIntoXML(ByVal fileName As String)
        CAT.XML.ObjectXMLSerializer.Save(_RS232XmlHelperClass, Me.GetAssemblyPath() & fileName)
    End Sub

    Public Sub WriteRS232SettingsIntoXML(ByVal filePath As String, ByVal fileName As String)
        CAT.XML.ObjectXMLSerializer.Save(_RS232XmlHelperClass, filePath & fileName)
    End Sub

    ''' <summary>
    ''' Each value uses its current setting as the default, so a missing key leaves that setting
    ''' unchanged. COMBaudRate and COMPort come last, and their setters close the port if they
    ''' change. A conversion failure partway leaves the earlier values already applied and is
    ''' rethrown as GeneralApplicationException.
    ''' </summary>
    Public Sub ReadRS232SettingsFromRegistry()
        Try
            HistoryDepthOfDataCommunication = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "HistoryDepthOfDataCommunication", CStr(HistoryDepthOfDataCommunication)))
            SingleSlaveAddressMode = CBool(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "UniqueSlaveAddressMode", CStr(SingleSlaveAddressMode)))
            DeviceWithInternalRS485Communication = CBool(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "DeviceWithInternalRS485Communication", CStr(DeviceWithInternalRS485Communication)))
            NumberOfDevices = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "NumberOfDevices", CStr(NumberOfDevices)))
            EchoTimeOut = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "EchoTimeOut", CStr(EchoTimeOut)))
            TimeOutFirstAnswer = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "TimeOutFirstAnswer", CStr(TimeOutFirstAnswer)))
            TimeOutNextAnswer = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "TimeOutNextAnswer", CStr(TimeOutNextAnswer)))
            SlaveAddress = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "SlaveAddress", CStr(SlaveAddress)))
            COMBaudRate = CType(CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "BaudRate", CStr(CInt(COMBaudRate)))), BaudRateValue)
            COMPort = CInt(GetSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "COMPort", CStr(COMPort)))
        Catch ex As Exception
            Throw New RS232Exception.GeneralApplicationException("Registry-Settings could not be read. Please restart program or contact author!", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same keys that ReadRS232SettingsFromRegistry reads. The baud rate is stored as
    ''' its plain bps number through the enum's integer value.
    ''' </summary>
    Public Sub WriteRS232SettingsIntoRegistry()
        Try
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "HistoryDepthOfDataCommunication", CStr(HistoryDepthOfDataCommunication))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "UniqueSlaveAddressMode", CStr(SingleSlaveAddressMode))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "DeviceWithInternalRS485Communication", CStr(DeviceWithInternalRS485Communication))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "NumberOfDevices", CStr(NumberOfDevices))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "EchoTimeOut", CStr(EchoTimeOut))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "TimeOutFirstAnswer", CStr(TimeOutFirstAnswer))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "TimeOutNextAnswer", CStr(TimeOutNextAnswer))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "SlaveAddress", CStr(SlaveAddress))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "BaudRate", CStr(CInt(COMBaudRate)))
            SaveSetting(ProgramNameWhichUsesSerCom, DeviceName & " - RS232 Settings", "COMPort", CStr(COMPort))
        Catch ex As Exception
            Throw New RS232Exception.GeneralApplicationException("Registry-Settings could not be saved. Please restart program or contact author!", ex)
        End Try
    End Sub

    ''' <summary>
    ''' If Close throws, the port object is disposed instead.
    ''' </summary>
    Public Sub CloseCOMPort()
        SyncLock Me
            Try
                If RS232BaseNew.IsOpen Then
                    RS232BaseNew.Close()
                End If
            Catch ex As Exception
                RS232BaseNew.Dispose()
            End Try
        End SyncLock
    End Sub

    Public Function OpenCOMPort() As Boolean
        Return OpenCOMPort(COMPort, COMBaudRate)
    End Function

    ''' <summary>
    ''' COMPort and COMBaudRate are assigned through their setters, and these close the port when
    ''' the values differ, so the IsOpen check below reopens it with the new values. While Break is
    ''' set, the method returns True without opening. After a successful open it discards up to
    ''' NumberOfDevices pending lines, waiting 300 ms for the first, without regard to Break. Every
    ''' path that does not throw returns True.
    ''' </summary>
    Public Function OpenCOMPort(ByVal port As Integer, ByVal baudRate As BaudRateValue) As Boolean
        Dim comPortInUse As Boolean
        SyncLock RS232BaseNew
            Try
                COMPort = port
                COMBaudRate = baudRate
                If Not RS232BaseNew.IsOpen Then
                    RS232BaseNew.CommPort = port
                    RS232BaseNew.BaudRate = CInt(baudRate)
                    If RS232DataForm IsNot Nothing Then
                        RS232DataForm.SetTitle()
                    End If
                    If Not Break Then
                        If RS232BaseNew.Open Then
                            ClearBuffer(NumberOfDevices, 300, False)
                            Return True
                        End If
                        comPortInUse = True
                    Else
                        Return True
                    End If
                End If
            Catch ex As UnauthorizedAccessException
                Throw New RS232Exception.GeneralCommunicationException("COM-Port open exception! Actual choosen COM-Port: " & CStr(COMPort) & vbCrLf & "Please close any other aplication which uses this COM-Port and check your communication settings!" & vbCrLf & "Advanced error info: " & ex.Message, ex)
            Catch ex As IOException
                Throw New RS232Exception.GeneralCommunicationException("COM-Port open exception! Actual choosen COM-Port: " & CStr(COMPort) & vbCrLf & "Please close any other aplication which uses this COM-Port and check your communication settings!" & vbCrLf & "Advanced error info: " & ex.Message, ex)
            Catch ex As Exception
                Throw New RS232Exception.GeneralCommunicationException("An error occurred! Please restart program or contact author!" & vbCrLf & "Error: " & ex.ToString(), ex)
            End Try
            ' Raised after the Try block, so the generic Exception handler above does not wrap it
            ' into a GeneralCommunicationException.
            If comPortInUse Then
                Throw New RS232Exception.ComPortInUseException("The COM-Port is used by another application.")
            End If
            Return True
        End SyncLock
    End Function

    Public Sub ClearBuffer()
        ClearBuffer(NumberOfDevices, EchoTimeOut, CmdTunnelingToAUX)
    End Sub

    Public Sub ClearBuffer(ByVal minimumNumberOfAnswers As Integer, ByVal timeOutFirstAnswer As Integer, ByVal cmdTunnelingToAUX As Boolean)
        ClearBuffer(minimumNumberOfAnswers, timeOutFirstAnswer, cmdTunnelingToAUX, True)
    End Sub

    ''' <summary>
    ''' First reads and discards up to minimumNumberOfAnswers lines and stops at the first timeout.
    ''' Over COM the first read waits timeOutFirstAnswer and later reads wait TimeOutNextAnswer.
    ''' Over AUX every read waits timeOutFirstAnswer. Example: (3, 500, False) waits up to 500 ms
    ''' and then up to TimeOutNextAnswer twice. Only the queue for the chosen path is emptied, and
    ''' the driver's input buffer is discarded with any error ignored. A minimum of 0 only empties.
    ''' </summary>
    Public Sub ClearBuffer(ByVal minimumNumberOfAnswers As Integer, ByVal timeOutFirstAnswer As Integer, ByVal cmdTunnelingToAUX As Boolean, ByVal breakable As Boolean)
        SyncLock Me
            If minimumNumberOfAnswers > 0 Then
                Dim answer As String
                Dim answerCount As Integer
                If Not cmdTunnelingToAUX Then
                    answer = ReadLineFromBufferCOM(timeOutFirstAnswer, breakable)
                    answerCount = 1
                    While answer IsNot Nothing AndAlso answerCount < minimumNumberOfAnswers AndAlso (Not Break OrElse Not breakable)
                        answer = ReadLineFromBufferCOM(TimeOutNextAnswer, breakable)
                        answerCount += 1
                    End While
                Else
                    answer = ReadLineFromBufferAux(timeOutFirstAnswer)
                    answerCount = 1
                    While answer IsNot Nothing AndAlso Not Break AndAlso answerCount < minimumNumberOfAnswers
                        answer = ReadLineFromBufferAux(timeOutFirstAnswer)
                        answerCount += 1
                    End While
                End If
            End If
            ' queueStd is kept when tunneling, and queueAux is kept when not, so clearing one path
            ' leaves lines that belong to the other.
            If queueStd.Count > 0 AndAlso Not cmdTunnelingToAUX Then
                SyncLock queueStd.SyncRoot
                    queueStd.Clear()
                End SyncLock
            End If
            If queueAux.Count > 0 Then
                If cmdTunnelingToAUX Then
                    SyncLock queueAux.SyncRoot
                        queueAux.Clear()
                    End SyncLock
                End If
            End If
            If RS232BaseNew.IsOpen Then
                Try
                    RS232BaseNew.DiscardInBuffer()
                Catch ex As IOException
                Catch ex As Exception
                End Try
            End If
        End SyncLock
    End Sub

    Public Sub ClearBufferOfRawData()
        SyncLock Me
            SyncLock queueChar.SyncRoot
                queueChar.Clear()
            End SyncLock
        End SyncLock
    End Sub

    Public Sub SendRawData(ByVal rawDataByte As Byte)
        SendRawData(rawDataByte, CmdTunnelingToAUX, AuxSlaveAddress)
    End Sub

    ''' <summary>
    ''' Opens the port if needed and writes the byte unless Break is set. The SendingToCOM event is
    ''' raised in both cases.
    ''' </summary>
    Public Sub SendRawData(ByVal rawDataByte As Byte, ByVal cmdTunnelingToAUX As Boolean, ByVal slaveAddressOfAux As Integer)
        If Not OpenCOMPort() Then
            Throw New RS232Exception.GeneralCommunicationException("The error 'COMPort is in use' occurred! " & vbCrLf & "Please close any application which can cause this conflict.")
        End If
        Try
            If Not Break Then
                RS232BaseNew.OutputRawData = rawDataByte
            End If
            RaiseEvent SendingToCOM(rawDataByte.ToString())
        Catch ex As Exception
            Throw New RS232Exception.GeneralCommunicationException("An error occurred in Sub SendRawData! Please Contact Author", ex)
        End Try
    End Sub

    Public Sub SendCommand(ByVal stringToSend As String)
        SendCommand(stringToSend, SendCommandDelayTime)
    End Sub

    ''' <summary>
    ''' The whole call is skipped while Break is set. The lock is on RS232BaseNew, the same object
    ''' OpenCOMPort locks, so a call from this thread can enter both. Unsent output is discarded
    ''' before the command is written with a trailing CR. The delay afterwards gives the device time
    ''' to reply before the caller reads.
    ''' </summary>
    Public Sub SendCommand(ByVal stringToSend As String, ByVal delayAfterSend As Integer)
        If Not Break Then
            SyncLock RS232BaseNew
                If Not OpenCOMPort() Then
                    Throw New RS232Exception.GeneralCommunicationException("The error 'COMPort is in use' occurred! " & vbCrLf & "Please close any application which can cause this conflict.")
                End If
                _lastCommand = stringToSend
                RaiseEvent SendingToCOM(stringToSend)
                Try
                    RS232BaseNew.DiscardOutBuffer()
                    RS232BaseNew.Output = stringToSend & vbCr
                    If delayAfterSend <> 0 Then
                        Delay(delayAfterSend)
                    End If
                Catch ex As UnauthorizedAccessException
                    Throw New RS232Exception.GeneralCommunicationException("The error '" & ex.Message & "' occurred! " & vbCrLf & "Maybe your serial cable is not compatible at this baud rate, another Program uses this COM-Port or the serial cable was disconnected!", ex.InnerException)
                Catch ex As Exception
                    Throw New RS232Exception.GeneralCommunicationException("The error '" & ex.Message & "' occurred! " & vbCrLf & "Maybe your serial cable is not compatible at this baud rate, another Program uses this COM-Port or the serial cable was disconnected!", ex.InnerException)
                End Try
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Appends ",index," and then the low 9 bits of the sum of all character codes, so the checksum
    ''' ranges from 0 to 511. Example: the first call on "1,RTY,1" gives "1,RTY,1,1," whose codes
    ''' sum to 578, and 578 And 511 = 66, so the result is "1,RTY,1,1,66".
    ''' </summary>
    Public Function AddProtocolExtension(ByVal stringToSend As String) As String
        If checksumIndex < 1000 Then
            checksumIndex += 1
        Else
            checksumIndex = 0
        End If
        stringToSend = stringToSend & "," & CStr(checksumIndex) & ","
        Dim checksum As Integer
        For Each character As Char In stringToSend
            checksum += Asc(character)
        Next
        checksum = checksum And 511
        Return stringToSend & CStr(checksum)
    End Function

    ''' <summary>
    ''' Without tunneling, this is the one-argument SendCommand. With tunneling, the command plus CR
    ''' is cut into frames, and each frame is sent directly to the COM device, which must answer OK.
    ''' NumberOfDevices is forced to 1 around each frame so only one handshake is awaited, and it is
    ''' restored afterwards. The first WrongAnswerException stops the remaining frames and makes the
    ''' result False.
    ''' </summary>
    Public Function SendCommand(ByVal stringToSend As String, ByVal cmdTunnelingToAUX As Boolean, ByVal slaveAddressOfAux As Integer) As Boolean
        SyncLock Me
            Dim auxCommandIndex As Integer = 1
            Dim savedNumberOfDevices As Integer
            Dim wrongAnswer As Boolean = False
            If Not Break Then
                If Not cmdTunnelingToAUX Then
                    SendCommand(stringToSend)
                Else
                    Dim auxCommands() As String
                    RaiseEvent SendingToAux(stringToSend)
                    auxCommands = AuxCommandEncoder(slaveAddressOfAux, stringToSend & vbCr)
                    auxCommandIndex = 0
                    While auxCommands.Length > auxCommandIndex AndAlso Not wrongAnswer
                        savedNumberOfDevices = NumberOfDevices
                        NumberOfDevices = 1
                        Try
                            SendCmdAndGetHS_Exception(auxCommands(auxCommandIndex), False, 1)
                        Catch ex As RS232Exception.WrongAnswerException
                            wrongAnswer = True
                        End Try
                        NumberOfDevices = savedNumberOfDevices
                        auxCommandIndex += 1
                    End While
                End If
            End If
            Return Not wrongAnswer
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs for every complete line from the port. The line is queued before AnswerFromCOM is
    ''' raised, so a handler sees it already waiting in the queue.
    ''' </summary>
    Private Sub RS232Base1_OnCommLine(ByVal theReceivedAnswer As String) Handles RS232BaseNew.OnCommLine
        _lastAnswer = theReceivedAnswer
        WriteIntoQueues(theReceivedAnswer)
        RaiseEvent AnswerFromCOM(theReceivedAnswer)
    End Sub

    Private Sub RS232Base1_OnCommRawDataByte(ByVal theReceivedRawDataByte As Byte) Handles RS232BaseNew.OnCommRawDataByte
        SyncLock queueChar.SyncRoot
            queueChar.Enqueue(theReceivedRawDataByte)
        End SyncLock
        RaiseEvent RawDataFromCOM(theReceivedRawDataByte)
    End Sub

    ''' <summary>
    ''' A line with three fields or fewer goes to queueStd unchanged. Otherwise field 3 picks the
    ''' target, but only when field 0 is non-empty and contains no "?". RDY goes to queueRDY of the
    ''' address in field 0, ERR sets that address's flag, and anything else goes to queueStd. A
    ''' non-numeric address, or one above 255, makes CInt or the array index throw.
    ''' </summary>
    Private Sub WriteIntoQueues(ByVal answer As String)
        Dim answerParts() As String = answer.Split(","c)
        Dim answerType As String
        Dim slaveAdr As Integer
        Dim partIndex As Integer
        Dim auxChar As String
        If answerParts.Length <= 3 Then
            SyncLock queueStd.SyncRoot
                queueStd.Enqueue(answer)
            End SyncLock
        Else
            Try
                If answerParts(0) <> "" AndAlso InStr(answerParts(0), "?", CompareMethod.Text) = 0 Then
                    answerType = answerParts(3)
                Else
                    answerType = ""
                End If
            Catch ex As Exception
                answerType = ""
            End Try
            Select Case answerType
                Case "RDY"
                    slaveAdr = CInt(answerParts(0))
                    queueRDY(slaveAdr).Enqueue(answer)
                ' Each field from index 4 onward is a decimal character code. Example: fields 4
                ' and 5 with "72" and "105" enqueue "H" and then "i", and raise one event for
                ' each.
                Case "CD"
                    slaveAdr = CInt(answerParts(0))
                    For partIndex = 4 To answerParts.Length - 1
                        auxChar = CStr(Chr(CInt(answerParts(partIndex))))
                        SyncLock queueAux.SyncRoot
                            queueAux.Enqueue(auxChar)
                        End SyncLock
                        RaiseEvent AnswerFromAuxAsOneChar(slaveAdr, auxChar)
                    Next
                Case "ERR"
                    slaveAdr = CInt(answerParts(0))
                    bufferERR(slaveAdr) = True
                Case Else
                    SyncLock queueStd.SyncRoot
                        queueStd.Enqueue(answer)
                    End SyncLock
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The slots are set to new empty queues rather than emptied, and all error flags are reset.
    ''' Old RDY and ERR reports are then lost.
    ''' </summary>
    Public Sub CheckIfSlaveAddressIsReady_Clear()
        Array.Clear(queueRDY, 0, queueRDY.Length)
        For i As Integer = 0 To queueRDY.Length - 1
            queueRDY(i) = New Queue()
        Next
        Array.Clear(bufferERR, 0, bufferERR.Length)
    End Sub

    ''' <summary>
    ''' Consumes at most one RDY entry and does not wait. The error flag is checked after that, so
    ''' an address with both a RDY entry and an error loses the entry and throws.
    ''' </summary>
    Public Function CheckIfSlaveAddressIsReady(ByVal slaveAdr As Integer) As Boolean
        Dim isReady As Boolean
        If queueRDY(slaveAdr).Count > 0 Then
            queueRDY(slaveAdr).Dequeue()
            isReady = True
        Else
            isReady = False
        End If
        If bufferERR(slaveAdr) Then
            bufferERR(slaveAdr) = False
            Throw New RS232Exception.SlaveAddressErrException(slaveAdr)
        End If
        Return isReady
    End Function

    ''' <summary>
    ''' Polls until one RDY entry is consumed, Break is set, or the timeout passes. On timeout it
    ''' just returns, without a result or an exception. Address 0 means any address: addresses 1 to
    ''' 255 are scanned in order, with a 1 ms pause for each empty one, so one full pass takes at
    ''' least about 255 ms, and queueRDY(0) is not checked in that mode.
    ''' </summary>
    Public Sub WaitUntilSlaveAddressIsReadyOrHasError(ByVal slaveAdr As Integer, ByVal timeout As Integer)
        Dim isReady As Boolean
        Dim finalTime As Integer = Environment.TickCount + timeout
        While Not isReady AndAlso Not Break AndAlso Environment.TickCount < finalTime
            If slaveAdr = 0 Then
                While slaveAdr <> 255 AndAlso Not isReady AndAlso Not Break AndAlso Environment.TickCount < finalTime
                    slaveAdr += 1
                    If queueRDY(slaveAdr).Count > 0 Then
                        queueRDY(slaveAdr).Dequeue()
                        isReady = True
                    Else
                        isReady = False
                        Delay(1)
                    End If
                    If bufferERR(slaveAdr) Then
                        bufferERR(slaveAdr) = False
                        Throw New RS232Exception.SlaveAddressErrException(slaveAdr)
                    End If
                End While
                ' Resets the address so the next pass of the outer loop starts the scan again at
                ' address 1.
                slaveAdr = 0
            Else
                If queueRDY(slaveAdr).Count > 0 Then
                    queueRDY(slaveAdr).Dequeue()
                    isReady = True
                Else
                    isReady = False
                    Delay(1)
                End If
                If bufferERR(slaveAdr) Then
                    bufferERR(slaveAdr) = False
                    Throw New RS232Exception.SlaveAddressErrException(slaveAdr)
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Collects characters from queueAux until a CR, the timeout, or Break; Break is ignored when
    ''' the device has internal RS485 communication. It then takes already queued characters up to a
    ''' CR without waiting. Example: H, i, CR returns "Hi". If no CR arrives, Nothing is returned
    ''' and the characters taken are lost.
    ''' </summary>
    Private Function _ReadLineFromBufferAux(ByVal timeOut As Integer) As String
        Dim aux As String = Nothing
        Dim inputAux As New StringBuilder()

        Dim finalTime As Double
        Dim timeOutDouble As Double
        timeOutDouble = CType(timeOut, Double)
        finalTime = Environment.TickCount + timeOutDouble

        While (aux <> vbCr) AndAlso (Environment.TickCount < finalTime) AndAlso ((Break = False) OrElse (DeviceWithInternalRS485Communication = True))
            If (queueAux.Count = 0) Then
                Thread.Sleep(1)
            Else
                SyncLock queueAux.SyncRoot
                    aux = CStr(queueAux.Dequeue())
                End SyncLock
                inputAux.Append(aux)
            End If
        End While
        While (aux <> vbCr AndAlso (queueAux.Count > 0))
            aux = CStr(queueAux.Dequeue())
            inputAux.Append(aux)
        End While
        If aux = vbCr Then
            inputAux.Remove(inputAux.Length - 1, 1)
            Return inputAux.ToString()
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Runs the AUX reader on a thread-pool thread. Meanwhile this thread calls Delay(0), which on
    ''' the form's thread pumps messages, so the window stays responsive. SyncLock Me is held for
    ''' the whole wait. EndInvoke rethrows any exception raised by the reader.
    ''' </summary>
    Public Function ReadLineFromBufferAux(ByVal timeOut As Integer) As String
        SyncLock Me
            Dim _ReadLineFromBufferAuxDelegate As New ReadLineFromBufferAuxDelegate(AddressOf _ReadLineFromBufferAux)
            ' Starten des asynchronen Aufrufs
            Dim res As IAsyncResult = _ReadLineFromBufferAuxDelegate.BeginInvoke(timeOut, Nothing, Nothing)

            ' Warten auf Ende der Funktion 
            While (Not res.IsCompleted())
                Me.Delay(0)
            End While

            ' Ergebnis des Methodenaufrufs abrufen
            Return _ReadLineFromBufferAuxDelegate.EndInvoke(res)
        End SyncLock
    End Function
    Private Delegate Function ReadLineFromBufferAuxDelegate(ByVal timeOut As Integer) As String


    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a pool thread, so the flag below is set from another
    ''' thread while ReadLineFromBufferCOM polls it. SyncLock Me keeps two reads from sharing the
    ''' flag.
    ''' </summary>
    Private WithEvents timeOutTimer As New System.Timers.Timer
    Private timeOutElapsed As Boolean

    Private Sub timeOutTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timeOutTimer.Elapsed
        timeOutElapsed = True
    End Sub

    ''' <summary>
    ''' A line that is already queued is returned at once, without starting the timer. Otherwise the
    ''' queue is polled every 10 ms until a line arrives, the timer elapses, or Break stops a
    ''' breakable read; RS485 devices ignore Break. Nothing means no line arrived. timeOut must be
    ''' positive, because Timer.Interval rejects zero or less.
    ''' </summary>
    Public Function ReadLineFromBufferCOM(ByVal timeOut As Integer, ByVal breakable As Boolean) As String
        SyncLock Me
            Dim aux As String = Nothing

            If queueStd.Count = 0 Then
                timeOutTimer.Interval = timeOut
                timeOutElapsed = False
                timeOutTimer.Enabled = True

                While (aux Is Nothing) AndAlso (timeOutElapsed = False) AndAlso ((Break = False) OrElse ((breakable = False) OrElse DeviceWithInternalRS485Communication = True))
                    If (Me.queueStd.Count = 0) Then
                        Me.Delay(10)
                    Else
                        aux = CStr(queueStd.Dequeue())
                        timeOutTimer.Enabled = False
                    End If
                End While
                timeOutTimer.Enabled = False
            Else
                aux = CStr(queueStd.Dequeue())
            End If

            ' One last look after a timeout, so a line that arrived during the final polling
            ' interval is still returned, unless a breakable read was stopped by Break.
            If (timeOutElapsed = True) Then
                If (Break = False) OrElse (breakable = False) OrElse DeviceWithInternalRS485Communication Then
                    If (Me.queueStd.Count > 0) AndAlso (aux Is Nothing) Then
                        aux = CStr(Me.queueStd.Dequeue())
                    End If
                End If
            End If
            Return aux
        End SyncLock
    End Function

    Public Function ReadLineFromBufferCOM(ByVal timeOut As Integer) As String
        Return ReadLineFromBufferCOM(timeOut, True)
    End Function

#End Region

    ''' <summary>
    ''' Probes the device with an RTY command in the format currently in use. A PA reply ("wrong
    ''' parameter number") is taken to mean the device expects the other format, so the flag is
    ''' switched and the probe is repeated. When extended mode is off, the result is True only if
    ''' the repeated probe answers OK. When it is on, the result is False only if the plain probe
    ''' answers OK; otherwise the extension stays on. Up to 255 old lines are flushed first, and one
    ''' probe is sent ahead to discard its echo and answer.
    ''' </summary>
    Public Function CheckIfDeviceHasExtendedProtocol() As Boolean
        Dim hasExtendedProtocol As Boolean
        Dim answerParts() As String
        If Not ExtendedProtocolEnabled Then
            ClearBuffer(255, 500, False)
            SendCommand(CStr(SlaveAddress) & ",RTY,1", 100)
            ClearBuffer(2, EchoTimeOut, False)
            answerParts = SendCmdAndGetHS_Split(CStr(SlaveAddress) & ",RTY,1")
            If answerParts IsNot Nothing AndAlso answerParts(2) = "PA" Then
                ExtendedProtocolEnabled = True
                answerParts = SendCmdAndGetHS_Split(CStr(SlaveAddress) & ",RTY,1")
                If answerParts IsNot Nothing AndAlso answerParts(2) = "OK" Then
                    hasExtendedProtocol = True
                Else
                    hasExtendedProtocol = False
                End If
            Else
                hasExtendedProtocol = False
            End If
        Else
            ClearBuffer(255, 500, False)
            SendCommand(AddProtocolExtension(CStr(SlaveAddress) & ",RTY,1"), 100)
            ClearBuffer(2, EchoTimeOut, False)
            answerParts = SendCmdAndGetHS_Split(CStr(SlaveAddress) & ",RTY,1")
            If answerParts IsNot Nothing AndAlso answerParts(2) = "PA" Then
                ExtendedProtocolEnabled = False
                answerParts = SendCmdAndGetHS_Split(CStr(SlaveAddress) & ",RTY,1")
                If answerParts IsNot Nothing AndAlso answerParts(2) = "OK" Then
                    ExtendedProtocolEnabled = False
                    hasExtendedProtocol = False
                Else
                    ExtendedProtocolEnabled = True
                    hasExtendedProtocol = True
                End If
            Else
                ExtendedProtocolEnabled = True
                hasExtendedProtocol = True
            End If
        End If
        Return hasExtendedProtocol
    End Function

    ''' <summary>
    ''' Sends RTY to addresses 1 to 255 with 1 ms between writes, without waiting for echoes.
    ''' Whenever a line is queued, one line is taken after 50 ms. Lines left afterwards are drained
    ''' with 100 ms pauses. Only lines containing ",OK," count, so echoes are ignored. Found
    ''' addresses fill the array from index 0, and the remaining slots of the 257 stay 0.
    ''' </summary>
    Public Function LookForSlaveAddresses(ByVal canSlaveAddressZeroBeUsed As Boolean) As Integer()
        Dim slaveAdr As Integer = 1
        Dim foundSlaveAdr As Integer
        Dim slaveAddresses(256) As Integer
        ClearBuffer(0, 0, False)
        Dim foundCount As Integer
        Dim answer As String
        While slaveAdr < 256
            SendCommand(CStr(slaveAdr) & ",RTY,1", 1)
            slaveAdr += 1
            If queueStd.Count > 0 Then
                Delay(50)
                answer = queueStd.Dequeue().ToString()
                If answer.Contains(",OK,") Then
                    foundSlaveAdr = CInt(answer.Split(","c)(0))
                    If slaveAddresses(foundCount) <> slaveAdr Then
                        slaveAddresses(foundCount) = foundSlaveAdr
                        foundCount += 1
                    End If
                End If
            End If
        End While
        While queueStd.Count > 0
            answer = queueStd.Dequeue().ToString()
            Delay(100)
            If answer.Contains(",OK,") Then
                foundSlaveAdr = CInt(answer.Split(","c)(0))
                If slaveAddresses(foundCount) <> slaveAdr Then
                    slaveAddresses(foundCount) = foundSlaveAdr
                    foundCount += 1
                End If
            End If
        End While
        ClearBuffer(NumberOfDevices, EchoTimeOut, False)
        Return slaveAddresses
    End Function

    Public Function LookForDevice() As Integer
        Return LookForDevice(DeviceNameShort, SlaveAddress)
    End Function

    Public Function LookForDevice(ByVal deviceNameShort As String) As Integer
        Return LookForDevice(deviceNameShort, SlaveAddress)
    End Function

    ''' <summary>
    ''' Counts the answers whose name contains _deviceNameShort. Any other answer at the requested
    ''' address, or at any address when that address is 0, marks a different device. The mismatch
    ''' exceptions are thrown only when at least one match was found and ThrowRS232Exceptions is
    ''' True. Other RS232Exceptions from the query are swallowed and give a result of 0.
    ''' </summary>
    Public Function LookForDevice(ByVal _deviceNameShort As String, ByVal _slaveAddress As Integer) As Integer
        Dim devicesFound As Integer
        Dim differentDeviceFound As Boolean
        Dim deviceIndex As Integer
        SyncLock Me
            Dim devices(,) As String = Nothing
            Dim foundSlaveAdr As Integer
            Try
                ClearBuffer(0, 0, False)
                devices = GetSlaveAddressAndNameOfDevices(_slaveAddress)
            Catch ex As RS232Exception.ComPortInUseException
                If ThrowRS232Exceptions Then
                    Throw New RS232Exception.ComPortInUseException("The COM-Port is used by another application.")
                End If
            Catch ex As RS232Exception
            End Try
            If devices Is Nothing Then
                devicesFound = 0
            Else
                While devices.GetLength(0) > deviceIndex
                    foundSlaveAdr = CInt(devices(deviceIndex, 0))
                    ' Entries built from a non-OK return code begin with "Err Code: ", so this
                    ' throws for the first device that rejected the query.
                    If InStr(devices(deviceIndex, 1), "Err") <> 0 AndAlso ThrowRS232Exceptions Then
                        Throw New RS232Exception.WrongAnswerException("To the command '" & GetLastSentCommand() & "' was received the following error answer: " & devices(deviceIndex, 1))
                    End If
                    If InStr(devices(deviceIndex, 1), _deviceNameShort) <> 0 Then
                        devicesFound += 1
                    ElseIf foundSlaveAdr = _slaveAddress OrElse _slaveAddress = 0 Then
                        If InStr(devices(deviceIndex, 1), _deviceNameShort) = 0 Then
                            differentDeviceFound = True
                        End If
                    End If
                    deviceIndex += 1
                End While
            End If
            If devicesFound > 0 Then
                If _slaveAddress = 0 Then
                    If differentDeviceFound AndAlso ThrowRS232Exceptions Then
                        Throw New RS232Exception.DifferentTypeOfDeviceAtSlaveAddressZeroException()
                    End If
                End If
                If differentDeviceFound AndAlso ThrowRS232Exceptions Then
                    Throw New RS232Exception.DifferentTypeOfDeviceAtSameSlaveAddressException()
                End If
            End If
            Return devicesFound
        End SyncLock
    End Function

    ''' <summary>
    ''' Devices with internal RS485 communication are queried at the configured address. All others
    ''' are queried at address 0.
    ''' </summary>
    Public Function GetSlaveAddressAndNameOfDevices() As String(,)
        If DeviceWithInternalRS485Communication Then
            Return GetSlaveAddressAndNameOfDevices(SlaveAddress)
        Else
            Return GetSlaveAddressAndNameOfDevices(0)
        End If
    End Function

    ''' <summary>
    ''' Makes at most two attempts, and the timeouts grow with NumberOfDevices; for 3 devices the
    ''' echo wait is 2500 ms and the answer wait 1400 ms. Each attempt writes the command twice and
    ''' skips one HS,DF line before taking the echo. An echo that is missing or does not start with
    ''' a digit ends the search. Returns one row per answer with the address and the name or an
    ''' error text, or Nothing.
    ''' </summary>
    Public Function GetSlaveAddressAndNameOfDevices(ByVal _slaveAddress As Integer) As String(,)
        SyncLock Me
            Dim answerReceived As Boolean = False
            Dim echo As String
            Dim answerParts() As String
            Dim answers() As String
            Dim devices(,) As String = Nothing
            Dim command As String
            Dim answerIndex As Integer = 0
            Dim tries As Integer = 0
            Dim timeOutEcho As Integer = 1000 + NumberOfDevices * 500
            Dim timeOutAnswers As Integer = 500 + NumberOfDevices * 300
            If OpenCOMPort() Then
                command = CStr(_slaveAddress) & ",RTY,1"
                If ExtendedProtocolEnabled Then
                    command = AddProtocolExtension(command)
                End If
                While tries <= 1 AndAlso Not answerReceived
                    tries += 1
                    ClearBuffer(1, 1, CmdTunnelingToAUX)
                    SendCommand(command, 500)
                    SendCommand(command, 100)
                    echo = ReadLineFromBufferCOM(timeOutEcho)
                    If InStr(echo, "HS,DF") > 0 Then
                        echo = ReadLineFromBufferCOM(timeOutEcho)
                    End If
                    If echo Is Nothing OrElse Not Char.IsDigit(echo, 0) Then
                        tries = 2
                    ElseIf echo = command Then
                        If _slaveAddress > 0 AndAlso SingleSlaveAddressMode Then
                            ' Two writes produced two echoes and, in this mode, two answers. One
                            ' echo has been read, so 3 lines remain to discard before the real
                            ' query.
                            ClearBuffer(3, timeOutAnswers, CmdTunnelingToAUX)
                            answers = New String(0) {}
                            answers(0) = SendCmdAndGetHS_Single(CStr(_slaveAddress) & ",RTY,1")
                            If answers(0) Is Nothing Then
                                answers = Nothing
                            End If
                        Else
                            ' Two writes to N devices produce two echoes and up to 2N answers, and
                            ' one echo has been read. That leaves 1+2N lines; for N=2, 5 lines are
                            ' discarded.
                            ClearBuffer(1 + NumberOfDevices * 2, timeOutAnswers, CmdTunnelingToAUX)
                            answers = SendCmdAndGetHS_All(CStr(_slaveAddress) & ",RTY,1")
                        End If
                        If answers IsNot Nothing Then
                            answerReceived = True
                            devices = New String(answers.Length - 1, 1) {}
                            answerIndex = 0
                            While answers.Length > answerIndex
                                answerParts = answers(answerIndex).Split(","c)
                                devices(answerIndex, 0) = answerParts(0)
                                ' Field 2 is the return code, and with OK field 3 carries the
                                ' device name. Otherwise the code is kept as an error text, which
                                ' LookForDevice looks for by "Err".
                                If answerParts(2).Equals("OK") Then
                                    devices(answerIndex, 1) = answerParts(3)
                                Else
                                    devices(answerIndex, 1) = "Err Code: " & answerParts(2)
                                End If
                                answerIndex += 1
                            End While
                        Else
                            answerReceived = False
                            If tries <= 1 Then
                                If _slaveAddress > 0 AndAlso SingleSlaveAddressMode Then
                                    ClearBuffer(3, timeOutAnswers, CmdTunnelingToAUX)
                                    ClearBuffer(255, 100, CmdTunnelingToAUX)
                                Else
                                    ClearBuffer(1 + NumberOfDevices * 2, timeOutAnswers, CmdTunnelingToAUX)
                                    ClearBuffer(255, 100, CmdTunnelingToAUX)
                                End If
                            End If
                        End If
                    ElseIf tries <= 1 Then
                        If _slaveAddress > 0 AndAlso SingleSlaveAddressMode Then
                            ClearBuffer(3, timeOutAnswers, CmdTunnelingToAUX)
                        Else
                            ClearBuffer(1 + NumberOfDevices * 2, timeOutAnswers, CmdTunnelingToAUX)
                        End If
                    End If
                End While
            End If
            Return devices
        End SyncLock
    End Function

    Public Function SendCmdAndGetHS_All(ByVal commandToSend As String, ByVal cmdTunnelingToAUX As Boolean, ByVal slaveAddressOfAux As Integer) As String()
        Return SendCmdAndGetHS_All(commandToSend, cmdTunnelingToAUX, slaveAddressOfAux, NumberOfDevices)
    End Function

    Public Function SendCmdAndGetHS_All(ByVal commandToSend As String) As String()
        Return SendCmdAndGetHS_All(commandToSend, CmdTunnelingToAUX, AuxSlaveAddress, NumberOfDevices)
    End Function

    ''' <summary>
    ''' The extension is added once before the loop, so a retry resends the same index and checksum
    ''' and the echo still matches. Each attempt writes, waits EchoTimeOut for an exact echo, and
    ''' then reads up to numberOfDevices answers. The first answer waits TimeOutFirstAnswer and the
    ''' rest wait TimeOutNextAnswer. A wrong echo or no answer counts as a failed try. After two
    ''' failed tries, SendCmdErrorHandling throws or returns, and the result is Nothing. Return
    ''' codes are not checked here.
    ''' </summary>
    Public Function SendCmdAndGetHS_All(ByVal commandToSend As String, ByVal cmdTunnelingToAUX As Boolean, ByVal slaveAddressOfAux As Integer, ByVal numberOfDevices As Integer) As String()
        Dim finished As Boolean
        Dim noAnswerWithTheSlaveAddress As Boolean
        SyncLock Me
            Dim echo As String = Nothing
            Dim answer As String = Nothing
            Dim answers() As String = Nothing
            Dim answerList As New ArrayList(255)
            Dim tries As Integer
            If Not SendRS232CommandAgainAfterIncorrectAnswer Then
                tries = 1
            Else
                tries = 0
            End If
            ClearBuffer(0, 0, False)
            If cmdTunnelingToAUX Then
                answers = New String(0) {}
                answers(0) = SendCmdAndGetHS_Aux(slaveAddressOfAux, commandToSend)
                If answers(0) Is Nothing Then
                    answers = Nothing
                End If
            Else
                If ExtendedProtocolEnabled Then
                    commandToSend = AddProtocolExtension(commandToSend)
                End If
                While Not finished AndAlso Not Break
                    If tries >= 2 Then
                        SendCmdErrorHandling(noAnswerWithTheSlaveAddress, echo)
                        finished = True
                    Else
                        echo = Nothing
                        SendCommand(commandToSend, SendCommandDelayTime)
                        echo = ReadLineFromBufferCOM(EchoTimeOut)
                        If commandToSend <> echo Then
                            If Not Break OrElse DeviceWithInternalRS485Communication Then
                                If echo IsNot Nothing AndAlso Not echo.Contains("HS,DF") AndAlso tries = 2 Then
                                    Throw New RS232Exception.WrongCommandFormatException(commandToSend, echo)
                                End If
                                ' Discards the lines still coming in from this attempt, so they
                                ' are not taken as the echo of the retry.
                                ClearBuffer(numberOfDevices + 1, TimeOutNextAnswer, cmdTunnelingToAUX)
                                tries += 1
                            End If
                        Else
                            noAnswerWithTheSlaveAddress = False
                            answer = ReadLineFromBufferCOM(TimeOutFirstAnswer)
                            If answer IsNot Nothing Then
                                answerList.Add(answer)
                                While answer IsNot Nothing AndAlso (Not Break OrElse DeviceWithInternalRS485Communication) AndAlso answerList.Count < numberOfDevices
                                    answer = ReadLineFromBufferCOM(TimeOutNextAnswer)
                                    answerList.Add(answer)
                                End While
                            ElseIf Not Break Then
                                noAnswerWithTheSlaveAddress = True
                            End If
                            If answerList.Count >= 1 Then
                                ' The loop stops on the first Nothing but has already added it.
                                ' Example: with 3 devices and two answers, [a, b, Nothing] becomes
                                ' [a, b].
                                If answer Is Nothing Then
                                    answerList.RemoveAt(answerList.Count - 1)
                                End If
                                answers = DirectCast(answerList.ToArray(GetType(String)), String())
                                finished = True
                            ElseIf Not Break Then
                                tries += 1
                            End If
                            answerList.Clear()
                        End If
                    End If
                End While
            End If
            ' When Break cut the exchange short, partial answers are dropped, except for RS485
            ' devices, which ignore Break.
            If Break AndAlso Not DeviceWithInternalRS485Communication Then
                answers = Nothing
            End If
            Return answers
        End SyncLock
    End Function

    Public Function SendCmdAndGetHS_Single(ByVal commandToSend As String) As String
        Return SendCmdAndGetHS_Single(commandToSend, CmdTunnelingToAUX, AuxSlaveAddress)
    End Function

    ''' <summary>
    ''' In single-address mode, a command whose address does not start with "0" waits for only one
    ''' answer. Otherwise NumberOfDevices answers are awaited, and only the first is returned.
    ''' </summary>
    Public Function SendCmdAndGetHS_Single(ByVal commandToSend As String, ByVal cmdTunnelingToAUX As Boolean, ByVal slaveAddressOfAux As Integer) As String
        SyncLock Me
            Dim answers() As String
            If SingleSlaveAddressMode AndAlso Left(commandToSend, 1) <> "0" Then
                answers = SendCmdAndGetHS_All(commandToSend, cmdTunnelingToAUX, slaveAddressOfAux, 1)
            Else
                answers = SendCmdAndGetHS_All(commandToSend, cmdTunnelingToAUX, slaveAddressOfAux)
            End If
            If answers IsNot Nothing Then
                Return answers(0)
            Else
                Return Nothing
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs the same echo-then-answer exchange over the AUX queue, after sending the command as
    ''' tunneled frames. All waits are five times the usual setting; with EchoTimeOut at 3000, the
    ''' echo may take 15000 ms. Only one answer is read. When a frame is rejected, the send is
    ''' repeated without counting a try.
    ''' </summary>
    Private Function SendCmdAndGetHS_Aux(ByVal slaveAddressOfAux As Integer, ByVal commandToSend As String) As String
        SyncLock Me
            Dim finished As Boolean = False
            Dim noAnswerWithTheSlaveAddress As Boolean = False
            Dim echo As String = Nothing
            Dim answer As String = Nothing
            Dim answers() As String = Nothing
            Dim answerList As New ArrayList(255)
            Dim tries As Integer = 0
            While Not finished AndAlso Not Break
                If tries >= 2 Then
                    SendCmdErrorHandling(noAnswerWithTheSlaveAddress, echo)
                    finished = True
                ElseIf SendCommand(commandToSend, True, slaveAddressOfAux) Then
                    echo = ReadLineFromBufferAux(EchoTimeOut * 5)
                    If commandToSend <> echo Then
                        If Not Break OrElse DeviceWithInternalRS485Communication Then
                            If InStr(echo, "HS,DF") <> 0 AndAlso tries = 2 Then
                                Throw New RS232Exception.WrongCommandFormatException(commandToSend, echo)
                            End If
                            ClearBuffer(NumberOfDevices + 1, TimeOutNextAnswer * 5, True)
                            tries += 1
                        End If
                    Else
                        noAnswerWithTheSlaveAddress = False
                        answer = ReadLineFromBufferAux(TimeOutFirstAnswer * 5)
                        If answer IsNot Nothing Then
                            answerList.Add(answer)
                        ElseIf Not Break Then
                            noAnswerWithTheSlaveAddress = True
                        End If
                        If answerList.Count >= 1 Then
                            If answer Is Nothing Then
                                answerList.RemoveAt(answerList.Count - 1)
                            End If
                            answers = DirectCast(answerList.ToArray(GetType(String)), String())
                            finished = True
                        ElseIf Not Break Then
                            tries += 1
                        End If
                        answerList.Clear()
                    End If
                End If
            End While
            If Break AndAlso Not DeviceWithInternalRS485Communication Then
                answers = Nothing
            End If
            If answers IsNot Nothing Then
                Return answers(0)
            Else
                Return Nothing
            End If
        End SyncLock
    End Function

    <Obsolete()> _
    Public Function SendCmdAndGetHS_Part(ByVal commandToSend As String, ByVal answerPart As Integer) As String
        SyncLock Me
            Dim answerParts() As String = SendCmdAndGetHS_Split(commandToSend)
            If answerParts IsNot Nothing Then
                Return answerParts(answerPart)
            Else
                Return Nothing
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the readable interpretation of the first answer instead of the raw line, or Nothing
    ''' on Break or when there is no answer.
    ''' </summary>
    Public Function SendCmdAndGetHS_ReturnCode(ByVal commandToSend As String) As String
        SyncLock Me
            Dim answer As String = SendCmdAndGetHS_Single(commandToSend)
            If Not Break AndAlso answer IsNot Nothing Then
                Return HandshakeInterpreter(answer, False)
            Else
                Return Nothing
            End If
        End SyncLock
    End Function

    Public Function SendCmdAndGetHS_Split(ByVal commandToSend As String) As String()
        SyncLock Me
            Dim answer As String = SendCmdAndGetHS_Single(commandToSend)
            If answer IsNot Nothing Then
                Return answer.Split(","c)
            Else
                Return Nothing
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the raw answer only when field 2 is OK. A non-OK code, or no answer at all, throws
    ''' WrongAnswerException with the interpreted text, and this does not consult
    ''' ThrowRS232Exceptions. While Break is set, it returns Nothing instead.
    ''' </summary>
    Public Function SendCmdAndGetHS_Exception(ByVal commandToSend As String, Optional ByVal cmdTunnelingToAUX As Boolean = False, Optional ByVal slaveAddressOfAux As Integer = 1) As String
        SyncLock Me
            Dim answer As String = SendCmdAndGetHS_Single(commandToSend, cmdTunnelingToAUX, slaveAddressOfAux)
            If Not Break Then
                Dim interpretation As String = HandshakeInterpreter(answer, False)
                If answer IsNot Nothing Then
                    If answer.Split(","c)(2) <> "OK" Then
                        Throw New RS232Exception.WrongAnswerException("To the command '" & GetLastSentCommand() & "' was received the following error answer: " & vbCrLf & interpretation)
                    End If
                    Return answer
                Else
                    Throw New RS232Exception.WrongAnswerException("To the command '" & GetLastSentCommand() & "' was received the following error answer: " & vbCrLf & interpretation)
                End If
            End If
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' The checks run in order of precedence: an echo followed by silence is reported first, then a
    ''' missing echo, then a wrong echo. With ThrowRS232Exceptions False it returns quietly, and the
    ''' callers then return Nothing.
    ''' </summary>
    Private Sub SendCmdErrorHandling(ByVal noAnswerWithTheSlaveAddress As Boolean, ByVal echo As String)
        If ThrowRS232Exceptions Then
            If noAnswerWithTheSlaveAddress Then
                Throw New RS232Exception.SlaveAddressNoAnswerException()
            End If
            If echo Is Nothing Then
                Throw New RS232Exception.EchoTimeOutException()
            End If
            Throw New RS232Exception.EchoWrongException(GetLastSentCommand(), echo)
        End If
    End Sub

    Public Sub UpdateAuxBaudRate()
        Dim baudRateCode As Integer
        ' The flag is cleared before sending, so a failed send is not repeated by a later call
        ' unless AuxBaudRate changes again. Codes 0 to 7 follow the rates from 1200 up to 115200.
        If auxBaudRateChanged Then
            auxBaudRateChanged = False
            Select Case _RS232XmlHelperClass.AuxBaudRate
                Case BaudRateValue.Baud_1200
                    baudRateCode = 0
                Case BaudRateValue.Baud_2400
                    baudRateCode = 1
                Case BaudRateValue.Baud_4800
                    baudRateCode = 2
                Case BaudRateValue.Baud_9600
                    baudRateCode = 3
                Case BaudRateValue.Baud__19200
                    baudRateCode = 4
                Case BaudRateValue.Baud__38400
                    baudRateCode = 5
                Case BaudRateValue.Baud__57600
                    baudRateCode = 6
                Case BaudRateValue.Baud___115200
                    baudRateCode = 7
            End Select
            ' Sent to the main device at SlaveAddress, not tunneled, and it must answer OK.
            ' Example: 9600 bps with SlaveAddress 1 sends "1,WCB,3".
            SendCmdAndGetHS_Exception(CStr(SlaveAddress) & ",WCB," & CStr(baudRateCode), False, 1)
        End If
    End Sub

    ''' <summary>
    ''' The text is turned into ASCII bytes. Each full group of five becomes one WC5 frame with five
    ''' decimal codes, and each leftover byte becomes its own WC1 frame. Example: "ABCDEFG" plus CR
    ''' is 8 bytes, giving "n,WC5,65,66,67,68,69", then WC1 frames with 70, 71 and 13. Empty input
    ''' gives an empty array.
    ''' </summary>
    Public Function AuxCommandEncoder(ByVal slaveAddressOfAux As Integer, ByVal commandToConvert As String) As String()
        Dim auxCommands() As String
        Dim asciiCode As Integer = 0
        Dim commandBytes() As Byte
        Dim commandIndex As Integer = 0
        Dim remainingBytes As Integer = 0
        Dim blocksOfFive As Integer = 0
        Dim byteIndex As Integer = 0
        Dim blockEnd As Integer = 0
        commandBytes = Encoding.ASCII.GetBytes(commandToConvert)
        blocksOfFive = CInt(Int(commandBytes.Length / 5))
        remainingBytes = commandBytes.Length Mod 5
        auxCommands = New String(blocksOfFive + remainingBytes - 1) {}
        While blocksOfFive > commandIndex
            blockEnd = byteIndex + 5
            auxCommands(commandIndex) = CStr(slaveAddressOfAux) & ",WC5"
            While blockEnd > byteIndex
                asciiCode = commandBytes(byteIndex)
                auxCommands(commandIndex) = auxCommands(commandIndex) & "," & CStr(asciiCode)
                byteIndex += 1
            End While
            commandIndex += 1
        End While
        While blocksOfFive + remainingBytes > commandIndex
            auxCommands(commandIndex) = CStr(slaveAddressOfAux) & ",WC1"
            asciiCode = commandBytes(byteIndex)
            auxCommands(commandIndex) = auxCommands(commandIndex) & "," & CStr(asciiCode)
            byteIndex += 1
            commandIndex += 1
        End While
        Return auxCommands
    End Function

    ''' <summary>
    ''' Maps a return code to readable text. Unknown codes get a fixed text, and Nothing gets "No
    ''' answer!".
    ''' </summary>
    Public Shared Function ReturnCodeInterpreter(ByVal returnCode As String) As String
        Dim interpretation As String
        If returnCode IsNot Nothing Then
            Select Case returnCode
                Case "OK"
                    interpretation = "Command executed, no error"
                Case "UC"
                    interpretation = "Unknown command"
                Case "PA"
                    interpretation = "Wrong parameter number"
                Case "NA"
                    interpretation = "Command is invalid in actual operation mode"
                Case "PR"
                    interpretation = "At least one parameter is out of range"
                Case "PL"
                    interpretation = "At least one parameter is too long"
                Case "DF"
                    interpretation = "Unknown data format"
                Case "CS"
                    interpretation = "Checksum error"
                Case Else
                    interpretation = "The return code is not defined. Please contact author"
            End Select
        Else
            interpretation = "No answer!"
        End If
        Return interpretation
    End Function

    ''' <summary>
    ''' Builds the text from the code in field 2, then the fields from index 3 onward joined by
    ''' commas, then the raw line. Example: "1,HS,OK,ABC,5" gives the OK text, "Parameterlist:
    ''' ABC,5" and "Handshake: 1,HS,OK,ABC,5" on separate lines. A line with fewer than three fields
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Function HandshakeInterpreter(ByVal handshake As String, Optional ByVal throwExceptionIfNotOK As Boolean = False) As String
        Dim answerParts() As String
        Dim interpretation As New StringBuilder()
        Dim result As String
        Dim partIndex As Integer = 3
        If handshake IsNot Nothing Then
            answerParts = handshake.Split(","c)
            interpretation.Append(ReturnCodeInterpreter(answerParts(2)))
            If answerParts.Length >= 4 Then
                interpretation.Append(vbCrLf & "Parameterlist: ")
                While partIndex < answerParts.Length - 1
                    interpretation.Append(answerParts(partIndex) & ",")
                    partIndex += 1
                End While
                interpretation.Append(answerParts(partIndex))
            End If
            interpretation.Append(vbCrLf & "Handshake: " & handshake)
            result = interpretation.ToString()
            If throwExceptionIfNotOK AndAlso ThrowRS232Exceptions AndAlso handshake.Split(","c)(2) <> "OK" Then
                Throw New RS232Exception.WrongAnswerException("To the command '" & GetLastSentCommand() & "' was received the following error answer: " & vbCrLf & result)
            End If
        Else
            result = "No answer!"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Setting it also cuts the port's ReadTimeout to 1 ms, and clearing it restores the default.
    ''' While it is True, SendCommand writes nothing and OpenCOMPort opens nothing, so it must be
    ''' cleared before communication can resume.
    ''' </summary>
    <Browsable(False)> _
    Public Property Break() As Boolean
        Get
            Return _break
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RS232BaseNew.ReadTimeout = 1
            Else
                RS232BaseNew.ReadTimeout = RS232Base.DefaultReadTimeout
            End If
            _break = value
        End Set
    End Property

    ''' <summary>
    ''' The caller picks the mode. Without pumping, it sleeps in 10 ms slices like the one-argument
    ''' overload. With pumping, it calls DoEvents about every 1 ms until the deadline or Break.
    ''' Example: 50 ms with pumping gives about 50 DoEvents calls.
    ''' </summary>
    Public Sub Delay(ByVal milliseconds As Integer, ByVal runDoEvents As Boolean)
        Dim remaining As Integer
        If Not runDoEvents Then
            remaining = milliseconds
            While remaining > 100 AndAlso Not Break
                Thread.Sleep(10)
                remaining -= 10
            End While
            If Not Break Then Thread.Sleep(remaining)
        Else
            Dim finalTicks As Long = DateTime.Now.Ticks + milliseconds * TimeSpan.TicksPerMillisecond
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(1)
            While DateTime.Now.Ticks < finalTicks AndAlso Not Break
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(1)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Without a form, or off the form's thread, this sleeps in 10 ms slices while more than 100 ms
    ''' remain, so Break can cut it short. The last 100 ms or less is slept unless Break is set.
    ''' Example: 2000 ms gives 190 slices and then 100 ms. On the form's thread it pumps messages
    ''' about every 10 ms until the deadline or Break. Pumping can run other handlers that call back
    ''' into this component. Thread.Sleep(-1) blocks indefinitely, and other negative values throw.
    ''' </summary>
    Public Sub Delay(ByVal milliseconds As Integer)
        Dim remaining As Integer
        If _ExternalForm Is Nothing OrElse _ExternalForm.InvokeRequired Then
            remaining = milliseconds
            While remaining > 100 AndAlso Not Break
                Thread.Sleep(10)
                remaining -= 10
            End While
            If Not Break Then Thread.Sleep(remaining)
        ElseIf milliseconds <= 1 Then
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(1)
        Else
            Dim finalTicks As Long = DateTime.Now.Ticks + milliseconds * TimeSpan.TicksPerMillisecond
            System.Windows.Forms.Application.DoEvents()
            While DateTime.Now.Ticks < finalTicks AndAlso Not Break
                Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Ignores Break entirely, and the caller decides whether messages are pumped. Example: 250 ms
    ''' without pumping gives 15 slices of 10 ms and then a final 100 ms sleep.
    ''' </summary>
    Public Shared Sub DelayUnbreakable(ByVal milliseconds As Integer, ByVal runDoEvents As Boolean)
        Dim finalTicks As Long = DateTime.Now.Ticks + milliseconds * TimeSpan.TicksPerMillisecond
        If Not runDoEvents Then
            Dim remaining As Integer = milliseconds
            While remaining > 100
                Thread.Sleep(10)
                remaining -= 10
            End While
            Thread.Sleep(remaining)
        Else
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(1)
            While DateTime.Now.Ticks < finalTicks
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(1)
            End While
        End If
    End Sub

    ''' <summary>
    ''' In the sleeping branch, Break only stops the 10 ms slicing: the rest is slept in one call,
    ''' so the total stays about the requested time either way.
    ''' </summary>
    Public Sub DelayUnbreakable(ByVal milliseconds As Integer)
        Dim finalTicks As Long = DateTime.Now.Ticks + milliseconds * TimeSpan.TicksPerMillisecond
        If _ExternalForm Is Nothing OrElse _ExternalForm.InvokeRequired Then
            Dim remaining As Integer = milliseconds
            While remaining > 100 AndAlso Not Break
                Thread.Sleep(10)
                remaining -= 10
            End While
            Thread.Sleep(remaining)
        Else
            Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
            While DateTime.Now.Ticks < finalTicks
                Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
            End While
        End If
    End Sub

    <Obsolete("Use this only in VB6")> _
    Public Sub DisposeSerComInVB6()
        ' Component.Dispose() calls the Dispose(True) override above, so Break is set and the
        ' windows and port are released.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' For a tunneled command, this is the last WC5 or WC1 frame sent, not the plain command.
    ''' </summary>
    Public Function GetLastSentCommand() As String
        Return _lastCommand
    End Function

    Public Function GetLastReceivedAnswer() As String
        Return _lastAnswer
    End Function

    ''' <summary>
    ''' Always shows a newly built dialog. When no usable dialog exists, the new one is disposed
    ''' after ShowDialog returns. Otherwise the old one is disposed first, and the new one stays
    ''' referenced until the next call or Dispose.
    ''' </summary>
    Public Sub SettingsShowDialog(Optional ByVal deviceName As String = "", Optional ByVal deviceNameShort As String = "", Optional ByVal programNameWhichUsesSerCom As String = "Unknown program name", Optional ByVal readWriteRS232SettingsWithRegistryInsteadOfXML As Boolean = True, Optional ByVal doReadWriteSettings As Boolean = True, Optional ByVal doCheckDeviceCommunication As Boolean = True, Optional ByVal simpleView As Boolean = False)
        If RS232Settings1 Is Nothing OrElse RS232Settings1.IsDisposed Then
            RS232Settings1 = Nothing
            RS232Settings1 = New RS232Settings()
            RS232Settings1.ShowDialog(Me, deviceName, deviceNameShort, programNameWhichUsesSerCom, readWriteRS232SettingsWithRegistryInsteadOfXML, doReadWriteSettings, doCheckDeviceCommunication, simpleView)
            RS232Settings1.Dispose()
            RS232Settings1 = Nothing
        Else
            RS232Settings1.Dispose()
            RS232Settings1 = Nothing
            RS232Settings1 = New RS232Settings()
            RS232Settings1.ShowDialog(Me, deviceName, deviceNameShort, programNameWhichUsesSerCom, readWriteRS232SettingsWithRegistryInsteadOfXML, doReadWriteSettings, doCheckDeviceCommunication, simpleView)
        End If
    End Sub

    ''' <summary>
    ''' Opens the data window first if it is missing or already disposed, so the text always has a
    ''' window to go to.
    ''' </summary>
    Public Sub DataCommunicationInsertString(ByVal text As String)
        If RS232DataForm Is Nothing OrElse RS232DataForm.IsDisposed Then
            DataCommunicationShow()
        End If
        RS232DataForm.InsertString(text)
    End Sub

    ''' <summary>
    ''' A new window gets this component through RS232Data's own Show overload. An existing one is
    ''' restored from the minimized state and focused, so there is only one window at a time.
    ''' </summary>
    Public Sub DataCommunicationShow()
        If RS232DataForm Is Nothing OrElse RS232DataForm.IsDisposed Then
            RS232DataForm = Nothing
            RS232DataForm = New RS232Data()
            RS232DataForm.Show(Me)
        Else
            RS232DataForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            RS232DataForm.Focus()
        End If
    End Sub

    Public Sub DataCommunicationClose()
        If RS232DataForm IsNot Nothing AndAlso Not RS232DataForm.IsDisposed Then
            RS232DataForm.Close()
        End If
    End Sub

    Public Sub DataCommunicationClear()
        If RS232DataForm IsNot Nothing Then
            RS232DataForm.ResetData()
        End If
    End Sub

    ''' <summary>
    ''' Forwards the window's closing event. A handler can set e.Cancel through the shared event
    ''' arguments.
    ''' </summary>
    Private Sub RS232Data1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles RS232DataForm.FormClosing
        RaiseEvent DataCommunicationClosing(sender, e)
    End Sub

    ''' <summary>
    ''' The underlying values are the bps rates themselves, so CInt gives the rate for
    ''' RS232Base.BaudRate and for the registry value directly.
    ''' </summary>
    Public Enum BaudRateValue As Integer
        Baud_1200 = 1200
        Baud_2400 = 2400
        Baud_4800 = 4800
        Baud_9600 = 9600
        Baud__19200 = 19200
        Baud__38400 = 38400
        Baud__57600 = 57600
        Baud___115200 = 115200
    End Enum

End Class
