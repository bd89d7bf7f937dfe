' Defines the error type for this serial-communication library and a family of specific errors
' nested inside it, each pairing a fixed message (or one built from constructor arguments) with
' its own error number. Every nested class inherits RS232Exception, so a single Catch of
' RS232Exception handles them all. Each nested class sets HResult only after its base constructor
' has run. Being nested, they are reached as RS232Exception.Name or through an import of
' RS232Exception, as the XML loader does with GeneralApplicationException.
#Region "Called Imports"
Imports System
Imports System.IO.Ports 'http://msdn.microsoft.com/en-us/library/system.io.ports.serialport_events.aspx,


#End Region ' Called Imports


#Region "Class RS232Exception  CAT.RS232Exception"
''' <summary>
''' Report errors to the caller
''' </summary>
''' <include file='permission.xml' path='//permission'/>
''' <remarks>
''' This exceptin can be throwed by many classes of this library
''' </remarks>
Public Class RS232Exception
  Inherits ApplicationException
  ''' <summary>
  ''' Base value for the error numbers: each nested class adds its own offset from 1 to 11 and no
  ''' two share one, so a number identifies the error type.
  ''' </summary>
  Public Const RS232ExceptionStartErrorNo As Integer = -2147206504   ' = 80043A98h ;

  '
  ' Variables: Error number

  Public RS232ExceptionErrorNo As Integer

  '
  ' Base Expression

  Public Sub New()
    MyBase.New()
    ' Captures HResult while the base constructor runs, so this field holds what
    ' ApplicationException assigned, not the value a nested class sets afterward in its own
    ' constructor.
    RS232ExceptionErrorNo = Me.HResult
  End Sub

  Public Sub New(ByVal message As String)
    MyBase.New(message)
    RS232ExceptionErrorNo = Me.HResult
  End Sub

  ''' <summary>
  ''' Keeps the causing exception as InnerException so the original failure stays visible to whoever
  ''' catches this one.
  ''' </summary>
  Public Sub New(ByVal message As String, ByVal innerException As Exception)
    MyBase.New(message, innerException)
    RS232ExceptionErrorNo = Me.HResult
  End Sub

  ''' <summary>
  ''' Exception echo timeout
  ''' </summary>
  Public Class EchoTimeOutException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const E_ECHOTIMEOUT_TEXT As String = "Device(s) don't reply with echo; e.g. if the EchoTimeOut is to short, or a device is disconnected or off."

    ''' <summary>
    ''' Worked value: -2147206504 + 1 = -2147206503.
    ''' </summary>
    Private Const E_ECHOTIMEOUT_ERROR_NR As Integer = RS232ExceptionStartErrorNo + 1

    '
    ' Constructors: Exception message

    Public Sub New()
      MyBase.New(E_ECHOTIMEOUT_TEXT)
      ' Set after MyBase.New returns, so HResult ends with this number while RS232ExceptionErrorNo
      ' keeps the earlier value.
      Me.HResult = E_ECHOTIMEOUT_ERROR_NR
    End Sub

  End Class

  Public Class EchoWrongException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const E_ECHOWRONG_TEXT As String = "Device(s) don't reply right the echo. Maybe the command is written wrong or the serial cable is damage."

    Private Const E_ECHOWRONG_ERROR_NR As Integer = RS232ExceptionStartErrorNo + 2

    ''' <summary>
    ''' Both arguments are appended on their own lines after the fixed text, e.g. command "0,RTY,1"
    ''' and echo "0,RTX,1" give three lines of message.
    ''' </summary>
    Public Sub New(ByVal lastSentCommand As String, ByVal echo As String)
      MyBase.New(E_ECHOWRONG_TEXT & vbCrLf & _
                 "Last send command: " & lastSentCommand & vbCrLf & _
                 "Echo: " & echo)
      Me.HResult = E_ECHOWRONG_ERROR_NR
    End Sub

  End Class

  ''' <summary>
  ''' Slave doesn't answer exception
  ''' </summary>
  Public Class SlaveAddressNoAnswerException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const SlaveAddressNoAnswerText As String = "The slave address does not answer. Possible reasons are: " & vbCrLf & _
                                                       "1. The device has a different slave address." & vbCrLf & _
                                                       "2. The number of devices was set wrong in the configuration." & vbCrLf & _
                                                       "3. The device is switched off."
    ''' <summary>
    ''' Offset 3, giving -2147206501.
    ''' </summary>
    Private Const SlaveAddressNoAnswerErrorNr As Integer = RS232ExceptionStartErrorNo + 3


    Public Sub New()
      MyBase.New(SlaveAddressNoAnswerText)
      Me.HResult = SlaveAddressNoAnswerErrorNr
    End Sub
  End Class

  ''' <summary>
  ''' Raised for slave address 0 when devices of another type answer on the same port; the message
  ''' asks for another address or devices of one type only.
  ''' </summary>
  Public Class DifferentTypeOfDeviceAtSlaveAddressZeroException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const DifferentTypeOfDeviceAtSlaveAddressZeroText As String = "The slave address 0 (zero) is chosen and another different type of device is detected at the COM port. Please choose another slave address or connect only devices from the same typ."
    Private Const DifferentTypeOfDeviceAtSlaveAddressZeroErrorNr As Integer = RS232ExceptionStartErrorNo + 4

    Public Sub New()
      MyBase.New(DifferentTypeOfDeviceAtSlaveAddressZeroText)
      Me.HResult = DifferentTypeOfDeviceAtSlaveAddressZeroErrorNr
    End Sub
  End Class

  Public Class DifferentTypeOfDeviceAtSameSlaveAddressException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const DifferentTypeOfDeviceAtSameSlaveAddressText As String = "Another different type of device is connected at the same slave address."
    Private Const DifferentTypeOfDeviceAtSameSlaveAddressErrorNr As Integer = RS232ExceptionStartErrorNo + 5

    Public Sub New()
      MyBase.New(DifferentTypeOfDeviceAtSameSlaveAddressText)
      Me.HResult = DifferentTypeOfDeviceAtSameSlaveAddressErrorNr
    End Sub
  End Class

  Public Class GeneralCommunicationException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const GeneralCommunicationErrorNr As Integer = RS232ExceptionStartErrorNo + 6

    ''' <summary>
    ''' Both constructors give the same number; only the message and the optional inner exception
    ''' differ.
    ''' </summary>
    Public Sub New(ByVal message As String)
      MyBase.New(message)
      Me.HResult = GeneralCommunicationErrorNr
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
      Me.HResult = GeneralCommunicationErrorNr
    End Sub
  End Class

  Public Class WrongCommandFormatException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const WrongCommandFormatErrorNr As Integer = RS232ExceptionStartErrorNo + 7

    ''' <summary>
    ''' Builds the message from a sample format, then the sent command and the device's answer, each
    ''' on its own line.
    ''' </summary>
    Public Sub New(ByVal command As String, ByVal answer As String)
      MyBase.New("The command has a wrong format. Try like '0,RTY,1' " & vbCrLf & _
                 "Sent command to the device: " & command & vbCrLf & _
                 "Answer from the device: " & answer)
      Me.HResult = WrongCommandFormatErrorNr
    End Sub
  End Class

  Public Class SlaveAddressErrException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const SlaveAddressErrErrorNr As Integer = RS232ExceptionStartErrorNo + 8

    ''' <summary>
    ''' The Integer address is converted to text by the &amp; operator, e.g. 5 gives "A device with
    ''' the slave address 5 sends the error flag...".
    ''' </summary>
    Public Sub New(ByVal slaveAddress As Integer)
      MyBase.New("A device with the slave address " & slaveAddress & " sends the error flag. Please switch your device off and on.")
      Me.HResult = SlaveAddressErrErrorNr
    End Sub
  End Class

  Public Class WrongAnswerException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const WrongAnswerErrorNr As Integer = RS232ExceptionStartErrorNo + 9

    Public Sub New(ByVal answer As String)
      MyBase.New(answer)
      Me.HResult = WrongAnswerErrorNr
    End Sub
  End Class

  ''' <summary>
  ''' Thrown by ObjectXMLSerializer.Load when XmlSerializer raises InvalidOperationException for a
  ''' bad XML file; that exception's own InnerException is passed on as the cause.
  ''' </summary>
  Public Class GeneralApplicationException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const GeneralApplicationErrorNr As Integer = RS232ExceptionStartErrorNo + 10

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
      Me.HResult = GeneralApplicationErrorNr
    End Sub
  End Class

  ''' <summary>
  ''' Offset 11, the highest used, giving -2147206493.
  ''' </summary>
  Public Class ComPortInUseException
    Inherits RS232Exception

    '
    ' Constant: Error number and text

    Private Const ComPortInUseExceptionNr As Integer = RS232ExceptionStartErrorNo + 11

    Public Sub New(ByVal message As String)
      MyBase.New(message)
      Me.HResult = ComPortInUseExceptionNr
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
      Me.HResult = ComPortInUseExceptionNr
    End Sub
  End Class

End Class ' Class RS232Exception
#End Region 'Class RS232Exception  CAT.RS232Exception
