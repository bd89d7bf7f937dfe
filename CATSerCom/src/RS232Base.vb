Imports CAT.SerCom
#Region "Imports"

Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Xml.Serialization

Imports CAT.SerCom.RS232Exception

#End Region ' Imports

''' <summary>
''' Serial port that passes incoming data to subscribers either as whole lines (OnCommLine) or as
''' single bytes (OnCommRawDataByte), depending on DoReadChar.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Class RS232Base
  Inherits System.IO.Ports.SerialPort

#Region "Members"

  ''' <summary>
  ''' Timeouts are in milliseconds: 10000 is 10 s and 120000 is 2 min.
  ''' </summary>
  Friend Const DefaultReadTimeout As Integer = 10000
  Friend Const DefaultWriteTimeout As Integer = 120000

  Private _baudrate As Integer

  ' ----------------   EVENTS   ----------------
  ' delegate for OnCommLine event used to pass one ID line received at the serial port.
  Friend Delegate Sub OnCommLineEventHandler(ByVal theReceivedLine As String)
  ' event to send text as a string to the GUI
  Friend Event OnCommLine As OnCommLineEventHandler

  ' delegate for OnCommRawDataByte event used to pass one data byte received at the serial port.
  Friend Delegate Sub OnCommRawDataByteEventHandler(ByVal theReceivedRawDataByte As Byte)
  ' event to send text as a byte to the GUI
  Friend Event OnCommRawDataByte As OnCommRawDataByteEventHandler

  Private _comPortName As String
  Private _input As String

  ' used whenever data is received on the serial port.
  Private data As New StringBuilder()
  Private dataChar As Char
  Private _doReadChar As Boolean

  Public Property DoReadChar() As Boolean
    Get
      Return _doReadChar
    End Get
    Set(ByVal value As Boolean)
      ' DataReceived fires once ReceivedBytesThreshold bytes are buffered, so this setting also
      ' decides how soon the handler runs.
      If value = True Then
        ' Raw data mode: raise the data received event for every single byte
        ReceivedBytesThreshold = 1
      Else
        ' Line mode waits for at least 4 buffered bytes, so a shorter reply stays unread until
        ' more bytes arrive.
        ReceivedBytesThreshold = 4
      End If
      _doReadChar = value
    End Set
  End Property

#End Region ' Members

#Region "Create & Init & Dispose"

  Public Sub New()
    MyBase.New()

    ' Define new line switch to first character (\r carriage return)
    ' Careful: as we don't use this serial port for the standard way, the 
    '          received '\n' would never been used and will never been processed;
    '          so it must always be waited for the first character of the string
    NewLine = Chr(13)

    ' By default the received data is read line by line
    DoReadChar = False

    ' Set the communication timeout to 10 seconds --> if we have no answer,
    ' then we must wait until the timeout is done
    ReadTimeout = RS232Base.DefaultReadTimeout

    ' Same for write timeout if the line is in use
    WriteTimeout = RS232Base.DefaultWriteTimeout
  End Sub

  ''' <summary>
  ''' SerialPort raises DataReceived on a worker thread, so OnCommLine and OnCommRawDataByte
  ''' handlers run off the GUI thread and must marshal any access to controls.
  ''' </summary>
  Private Sub SerialPortDataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles MyBase.DataReceived
    ' Message from serial part; a string
    If Not (DoReadChar) Then
      ' A closed, unplugged or silent port ends the loop quietly, and subscribers get no event
      ' about it.
      Try
        While BytesToRead <> 0
          ' ReadLine blocks for up to ReadTimeout when the buffered bytes hold no carriage
          ' return yet.
          RaiseEvent OnCommLine(Me.ReadLine())
        End While
      Catch portError As InvalidOperationException 'Port is closed
      Catch equipError As System.IO.IOException 'Com port disconnected
      Catch timeError As TimeoutException 'Read timeout
      End Try
    Else
      ' Get raw byte and send it to the GUI to prepare for the hex outout format;
      ' the work is done in the GUI class.
      Try
        While (Me.BytesToRead <> 0)
          System.Threading.Thread.Sleep(1) ' Workaround for a bug *** Must not be deleted ***
          ' Call special new serial port read function for read byte by byte
          RaiseEvent OnCommRawDataByte(CByte(Me.ReadByte()))
        End While
      Catch readErr As SystemException 'Port doesn't close well
      End Try
    End If
  End Sub

#End Region ' Create & Init & Dispose

  ''' <summary>
  ''' Lets derived classes raise OnCommLine without reading from the port.
  ''' </summary>
  Protected Sub OnRxLine(ByVal s As String)
    ' This thread should process all of the incoming lines of text to the GUI.
    RaiseEvent OnCommLine(s)
  End Sub

  Protected Sub OnRxChar(ByVal ch As Byte)
    ' This thread should process all of the incoming raw byte to the GUI.
    RaiseEvent OnCommRawDataByte(ch)
  End Sub
#Region "Properties"

  '
  '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
  '///
  '/// Properties; serial port properties
  '///
  '/////////////////////////////////////////////////////////////////////////////////////////////////////////////

  Friend WriteOnly Property Output() As String
    Set(ByVal Value As String)
      ' Write sends the text in the port's Encoding and appends no NewLine, so callers must add
      ' the terminator themselves.
      Write(Value)
    End Set
  End Property

  Friend WriteOnly Property OutputRawData() As Byte
    Set(ByVal Value As Byte)
      ' The byte goes out unchanged and bypasses Encoding.
      Dim bytes As Byte() = New Byte() {Value}
      Write(bytes, 0, 1)
    End Set
  End Property

  '
  ''' <summary>
  ''' Number of the serial port; the port name is "COM" followed by this number
  ''' </summary>
  ''' <value>Serial port number</value>
  '
  Friend Property CommPort() As Integer
    Get
      ' PortName = "COM1", "COM2", ...
      Dim portNumber As Integer
      Dim strPort As String

      strPort = PortName

      ' "COM12" gives 12, and a name shorter than 4 characters gives 0.
      If (strPort.Length >= 4) Then
        ' COM...
        portNumber = CInt(strPort.Remove(0, 3))
      End If

      Return (portNumber)
    End Get

    Set(ByVal Value As Integer)
      PortName = "COM" & Value
    End Set
  End Property

  '
  ''' <summary>
  ''' Open the serial port
  ''' </summary>
  ''' <value>True if the serial port is open</value>
  '
  Public ReadOnly Property Open() As Boolean
    Get
      '
      Try
        ' Reading this property opens the port. On a port that is already open, SerialPort.Open
        ' throws InvalidOperationException, so a second read returns IsOpen, which is True.
        ' Access denied, as when another program holds the port, returns False.
        MyBase.Open()
        Return (IsOpen)

      Catch Fails As InvalidOperationException
        Return (IsOpen)

      Catch e As System.IO.IOException
        Return (False)

      Catch e As UnauthorizedAccessException
        Return (False)
      End Try
    End Get
  End Property

#End Region ' Properties
End Class

Namespace Global.CAT.XML

#Region "Serializer"
  ''' <summary>
  ''' Reads and writes any object as XML, taking the type from the runtime type of the object passed
  ''' in.
  ''' </summary>
  Public Class ObjectXMLSerializer
    ''' <summary>
    ''' The argument only supplies the type. The result is a new instance, or Nothing after a Win32
    ''' error. A Nothing argument fails at GetType.
    ''' </summary>
    Public Shared Function Load(ByVal objObjectToLoad As Object, ByVal strXMLFilePathName As String) As Object
      Dim reader As TextReader = Nothing
      Dim ObjType As Type
      Dim s As XmlSerializer

      Try
        ObjType = objObjectToLoad.GetType
        s = New XmlSerializer(ObjType)
        reader = New StreamReader(strXMLFilePathName)
        ' XmlSerializer wraps XML content errors in InvalidOperationException, and only its inner
        ' cause is kept in the exception thrown below.
        objObjectToLoad = s.Deserialize(reader)
      Catch excInvalidOperation As InvalidOperationException
        ' GeneralApplicationException resolves through the import of the nested RS232Exception
        ' types.
        Throw New GeneralApplicationException("An error in the XML file (" + strXMLFilePathName + ") occurred. Please check the XML file is valid.", _
                                              excInvalidOperation.InnerException)
      Catch excWin32 As System.ComponentModel.Win32Exception
        objObjectToLoad = Nothing
        MessageBox.Show(excWin32.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
      Finally
        ' Closes the file even when reading or deserializing fails.
        If (Not reader Is Nothing) Then
          reader.Close()
        End If
      End Try

      Return (objObjectToLoad)
    End Function

    Public Shared Sub Save(ByVal objObjectToSave As Object, ByVal strXMLFilePathName As String)
      Dim writer As TextWriter = Nothing
      Dim ObjType As Type
      Dim s As XmlSerializer

      Try
        ObjType = objObjectToSave.GetType
        s = New XmlSerializer(ObjType)
        ' StreamWriter replaces an existing file. Serializer errors are not caught and reach the
        ' caller.
        writer = New StreamWriter(strXMLFilePathName)
        s.Serialize(writer, objObjectToSave)
      Catch excWin32 As System.ComponentModel.Win32Exception
        MessageBox.Show(excWin32.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
      Finally
        If (Not writer Is Nothing) Then
          writer.Close()
        End If
      End Try
    End Sub
  End Class
#End Region

End Namespace
