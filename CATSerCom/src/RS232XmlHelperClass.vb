''' <summary>
''' Holds the serial and device settings that ObjectXMLSerializer writes to and reads from an XML
''' file, with XmlFilePathName naming that file by default. XmlSerializer handles the public fields
''' and the two public read-write properties, so ComPort and DeviceName are stored even though they
''' wrap private fields. On load, XmlSerializer creates a new instance first, so any element missing
''' from the file keeps the initial value given here.
''' </summary>
Public Class RS232XmlHelperClass
  Public XmlFilePathName As String = "RS232Settings.xml"

  Private _ComPort As Integer = Defaults.ComPort
  Public COMBaudRate As RS232.BaudRateValue = RS232.BaudRateValue.Baud_1200

  Public SlaveAddress As Integer = Defaults.SlaveAddress
  Public DeviceWithInternalRS485Communication As Boolean = False
  Public AuxSlaveAddress As Integer = Defaults.AuxSlaveAddress
  Public AuxBaudRate As RS232.BaudRateValue = RS232.BaudRateValue.Baud_1200

  Public CmdTunnelingToAUX As Boolean = False
  Public EchoTimeOut As Integer = Defaults.EchoTimeOut
  Public TimeOutFirstAnswer As Integer = Defaults.TimeOutFirstAnswer
  Public TimeOutNextAnswer As Integer = Defaults.TimeOutNextAnswer
  Public NumberOfDevices As Integer = Defaults.NumberOfDevices
  Public UniqueSlaveAddressMode As Boolean = False
  Public HistoryDepthOfDataCommunication As Integer = Defaults.HistoryDepthOfDataCommunication

  Public DeviceNameShort As String = ""
  Private _DeviceName As String = "SerCom - Unknown device name"

  Public ProgramName As String

  Public Property ComPort() As Integer
    Get
      Return _ComPort
    End Get
    Set(ByVal Value As Integer)
      _ComPort = Value
    End Set
  End Property

  Public Property DeviceName() As String
    Get
      Return _DeviceName
    End Get
    Set(ByVal Value As String)
      _DeviceName = Value
    End Set
  End Property
End Class
