''' <summary>
''' Compile-time defaults for the serial link and its settings: port 1 at 1200 baud, main slave
''' address 0 and auxiliary address 1 at 1200 baud, one device, several feature switches, program
''' and device names, and the XML file names for saving settings. The timeout dialog uses
''' EchoTimeOut, TimeOutFirstAnswer and TimeOutNextAnswer as fixed bases and adds a per-device
''' amount to each. Being Const, the values are built into any code that reads them, and changing
''' one means rebuilding that code.
''' </summary>
Public Class Defaults

#Region "   Default values"

    Public Const ComPort As Integer = 1
    Public Const COMBaudRate As RS232.BaudRateValue = RS232.BaudRateValue.Baud_1200
    Public Const SlaveAddress As Integer = 0
    Public Const AuxSlaveAddress As Integer = 1
    Public Const AuxBaudRate As RS232.BaudRateValue = RS232.BaudRateValue.Baud_1200
    Public Const EchoTimeOut As Integer = 3000
    Public Const TimeOutFirstAnswer As Integer = 2000
    Public Const TimeOutNextAnswer As Integer = 3000
    Public Const NumberOfDevices As Integer = 1
    Public Const SingleSlaveAddressMode As Boolean = False
    Public Const DeviceWithInternalRS485Communication As Boolean = False
    Public Const HistoryDepthOfDataCommunication As Integer = 2000
    Public Const Break As Boolean = False
    Public Const ThrowRS232Exceptions As Boolean = True
    Public Const CmdTunnelingToAUX As Boolean = False
    Public Const RaiseEventsOff As Boolean = False

    'Extened protocol: Please adjust the following settings
    Public Const ProgramNameWhichUsesSerCom As String = "Unknown program name" ' "Application name of this program"
    Public Const DeviceName As String = "SerCom - Unknown device name" ' "Device name, which (this program) communicates with"
    Public Const DeviceNameShort As String = ""
    Public Const ExtendedProtocolEnabled As Boolean = False
    Public Const SendCommandDelayTime As Integer = 2000

    Public Const SendRS232CommandAgainAfterIncorrectAnswer As Boolean = True

    Public Const SaveSettingsAsXML As Boolean = True
    Public Const RS232SettingsXMLFileName As String = "RS232Settings.xml"
    Public Const DataSettingsXmlFileName As String = "RS232DataSettings.xml"

#End Region 'Default values

End Class
