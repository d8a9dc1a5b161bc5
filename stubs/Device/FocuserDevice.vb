' Stand-in for the focuser device. It listens where the Serial stand-in connects COM port N
' (127.0.0.1, port 4000 + N) and answers the focuser's serial protocol: every command and every reply
' ends with "#". Run as: FocuserDevice.exe N TEMPERATURE, the temperature in degrees C or N/A.
Module FocuserDevice

    Private position As Integer = 5000
    Private Const MaxPosition As Integer = 10000
    Private Const MaxIncrement As Integer = 1000
    Private Const StepSize As Integer = 10
    Private temperature As String

    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, 4000 + CInt(args(0)))
        temperature = args(1)
        listener.Start()
        Console.WriteLine("Focuser device on COM port " & args(0) & ", temperature " & temperature)
        ' One connection after another, until the program is stopped.
        While True
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream())
                Catch ex As IOException
                End Try
            End Using
        End While
    End Sub

    Private Sub Serve(ByVal stream As NetworkStream)
        Dim command As String = ""
        Dim reply As String
        Dim c As Integer = stream.ReadByte()
        While c >= 0
            If c = AscW("#") Then
                Console.WriteLine("device got " & command)
                reply = Answer(command)
                If reply IsNot Nothing Then
                    Dim bytes As Byte() = Encoding.ASCII.GetBytes(reply & "#")
                    stream.Write(bytes, 0, bytes.Length)
                End If
                command = ""
            Else
                command &= ChrW(c)
            End If
            c = stream.ReadByte()
        End While
    End Sub

    ''' <summary>The reply to one command, or Nothing for CH, which has none.</summary>
    Private Function Answer(ByVal command As String) As String
        Select Case Left(command, 2)
            Case "??"
                Return "OK"
            Case "?P"
                Return "P" & position
            Case "?V"
                Return "V" & MaxPosition
            Case "?I"
                Return "I" & MaxIncrement
            Case "?S"
                Return "S" & StepSize
            Case "?A"
                Return "A1"
            Case "?T"
                Return "T" & EncodeTemperature()
            Case "CI"
                position -= CInt(Mid(command, 3))
                Return "DONE"
            Case "CO"
                position += CInt(Mid(command, 3))
                Return "DONE"
        End Select
        Return Nothing
    End Function

    ''' <summary>Half degrees, as 16-bit two's complement below zero: 25.5 is 51, -25.5 is 65485.</summary>
    Private Function EncodeTemperature() As String
        If temperature = "N/A" Then
            Return temperature
        End If
        Dim halves As Integer = CInt(Double.Parse(temperature, CultureInfo.InvariantCulture) * 2)
        If halves < 0 Then
            halves += 65536
        End If
        Return halves.ToString()
    End Function

End Module
