' Stand-in for the ASCOM platform's helpers: the serial port and the profile, with the members that
' the driver calls.
Namespace Helper

    Public Enum PortSpeed
        ps9600 = 9600
    End Enum

    ''' <summary>
    ''' There is no serial port here: COM port N is a TCP connection to 127.0.0.1, port 4000 + N, where
    ''' the focuser device stand-in listens.
    ''' </summary>
    Public Class Serial
        Private m_client As TcpClient
        Private m_received As String = ""

        Public Property Port() As Integer
        Public Property Speed() As PortSpeed

        Public Property Connected() As Boolean
            Get
                Return m_client IsNot Nothing
            End Get
            Set(ByVal Value As Boolean)
                If Value And m_client Is Nothing Then
                    m_client = New TcpClient("127.0.0.1", 4000 + Port)
                    m_client.ReceiveTimeout = 5000
                ElseIf Not Value And m_client IsNot Nothing Then
                    m_client.Close()
                    m_client = Nothing
                End If
                m_received = ""
            End Set
        End Property

        Public Sub Transmit(ByVal data As String)
            Dim bytes As Byte() = Encoding.ASCII.GetBytes(data)
            m_client.GetStream().Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>
        ''' Reads until the terminator and returns what was read, terminator included; fails when it
        ''' does not come within the receive timeout.
        ''' </summary>
        Public Function ReceiveTerminated(ByVal terminator As String) As String
            Dim buffer(255) As Byte
            Dim count As Integer
            While m_received.IndexOf(terminator) < 0
                count = m_client.GetStream().Read(buffer, 0, buffer.Length)
                If count = 0 Then
                    Throw New IOException("The device closed the connection.")
                End If
                m_received &= Encoding.ASCII.GetString(buffer, 0, count)
            End While
            count = m_received.IndexOf(terminator) + terminator.Length
            ReceiveTerminated = m_received.Substring(0, count)
            m_received = m_received.Substring(count)
        End Function

        ''' <summary>Drops what was received and not yet read.</summary>
        Public Sub ClearBuffers()
            Dim buffer(255) As Byte
            While m_client.Available > 0
                m_client.GetStream().Read(buffer, 0, buffer.Length)
            End While
            m_received = ""
        End Sub
    End Class

    ''' <summary>
    ''' The ASCOM profile: each driver is a registry key under its device type, its default value the
    ''' driver's description.
    ''' </summary>
    Public Class Profile
        Public Property DeviceTypeV() As String

        Public Sub Register(ByVal driverID As String, ByVal descriptiveName As String)
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(DriversKey() & driverID)
                key.SetValue("", descriptiveName)
            End Using
        End Sub

        Public Sub Unregister(ByVal driverID As String)
            Registry.LocalMachine.DeleteSubKeyTree(DriversKey() & driverID, False)
        End Sub

        Private Function DriversKey() As String
            Return "SOFTWARE\ASCOM\" & DeviceTypeV & " Drivers\"
        End Function
    End Class

End Namespace
