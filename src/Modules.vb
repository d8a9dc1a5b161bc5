' Holds the driver's serial link and device state as module-level fields, and implements the text
' protocol the Focuser class relies on. Every command goes out through SendString ending in '#',
' and every reply is read through GetString up to '#'. Queries are '?' plus a letter, and replies
' echo that letter before a decimal value. ConnectFocuser takes the port number from
' CommonModule.ReadFile, performs a '??'/'OK' handshake, then fills the cached fields that the
' Focuser properties return. CommonModule keeps the ini path found on read so WriteFile can save
' the port back to the same file.
Option Explicit On
Option Strict On

Imports ASCOM
Imports ASCOM.Interface
Imports ASCOM.Helper
Imports System.IO
Imports System.Math

Module CodeModule

    ''' <summary>
    ''' One serial object shared by every Focuser instance. Link False closes it and ConnectFocuser
    ''' reopens it at 9600 baud.
    ''' </summary>
    Public m_serial As New ASCOM.Helper.Serial
    Public Comport As Short

    Public MyFocuserIsConnected As Boolean
    ''' <summary>
    ''' Set by Focuser.Move and cleared by CheckMoveEnded or Focuser.IsMoving. It is separate from
    ''' Moving, which tracks the serial wait loop.
    ''' </summary>
    Public MyFocuserIsMoving As Boolean
    Public MyFocuserIsAbsolute As Boolean
    Public CurPos As Integer
    Public MaxInc As Integer
    Public MaxVal As Integer
    Public StepVal As Integer
    Public MoveVal As Integer
    Public MoveDone As Boolean
    Public TempAvailable As Boolean
    Public TempVal As Double

    ''' <summary>
    ''' True while MoveFocuser waits for the device's DONE reply; CheckMoveEnded uses it to decide
    ''' the move has finished.
    ''' </summary>
    Public Moving As Boolean

    ''' <summary>
    ''' Turns an absolute target into a relative command from the freshly read position. With CurPos
    ''' 1000, target 400 sends CI600# and target 1500 sends CO500#; equal positions send CO0#. It
    ''' then blocks, reading replies until DONE, which also refreshes CurPos.
    ''' </summary>
    Public Sub MoveFocuser(ByVal moveval As Integer)
        Dim interval As Integer
        Dim strMoveVal As String
        If (MyFocuserIsAbsolute = True) Then
            GetCurPos()
            If (CurPos > moveval) Then
                interval = CurPos - moveval
                strMoveVal = Convert.ToString(interval)
                SendString("CI" & strMoveVal)
            Else
                interval = moveval - CurPos
                strMoveVal = Convert.ToString(interval)
                SendString("CO" & strMoveVal)
            End If
            Moving = True
            While Moving
                WaitForFocuser()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Any reply other than DONE is discarded, and the caller's loop reads the next one.
    ''' </summary>
    Public Sub WaitForFocuser()
        Dim retstr As String
        retstr = GetString()
        If (retstr = "DONE") Then
            Moving = False
            GetCurPos()
        End If
    End Sub

    Public Sub CheckMoveEnded()
        If (Moving = False) Then
            MyFocuserIsMoving = False
            MoveDone = True
        End If
    End Sub

    Private Function GetString() As String
        Dim ret_str As String
        ' The last character is dropped so that replies compare as plain text such as OK or DONE,
        ' without the '#' terminator.
        ret_str = m_serial.ReceiveTerminated("#")
        ret_str = Left(ret_str, Len(ret_str) - 1)
        GetString = ret_str
    End Function

    Public Sub ConnectFocuser()
        Dim retstr As String
        If (m_serial.Connected = False) Then
            CommonModule.ReadFile()
            ' Val reads the leading number of the ini file's first line, so "3" gives port 3.
            Comport = CShort(Val(CommonModule.ComStr))
            m_serial.Port = Comport
            m_serial.Speed = PortSpeed.ps9600
            m_serial.Connected = True
        End If
        ' The handshake runs even when the port was already open, so a reconnect checks the device
        ' again.
        SendString("??")
        retstr = GetString()
        If (retstr = "OK") Then
            MyFocuserIsConnected = True
            GetAllData()
        End If
    End Sub

    Private Sub GetAllData()
        ' Each query sends one command and reads one reply before the next is sent, keeping
        ' requests and replies paired on the shared port.
        GetCurPos()
        GetMaxVal()
        GetMaxInc()
        GetStepVal()
        GetFocuserType()
        GetTempVal()
    End Sub

    Public Sub GetCurPos()
        Dim retstr As String
        Dim firstChar As String
        SendString("?P")
        retstr = GetString()
        firstChar = Left(retstr, 1)
        ' A reply with another leading letter leaves CurPos unchanged; P1234 gives 1234.
        If (firstChar = "P") Then
            CurPos = Convert.ToInt32(Right(retstr, Len(retstr) - 1))
        End If
    End Sub

    Public Sub GetMaxVal()
        Dim retstr As String
        Dim firstChar As String
        SendString("?V")
        retstr = GetString()
        firstChar = Left(retstr, 1)
        If (firstChar = "V") Then
            MaxVal = Convert.ToInt32(Right(retstr, Len(retstr) - 1))
        End If
    End Sub

    Public Sub GetMaxInc()
        Dim retstr As String
        Dim firstChar As String
        SendString("?I")
        retstr = GetString()
        firstChar = Left(retstr, 1)
        If (firstChar = "I") Then
            MaxInc = Convert.ToInt32(Right(retstr, Len(retstr) - 1))
        End If
    End Sub

    Public Sub GetStepVal()
        Dim retstr As String
        Dim firstChar As String
        SendString("?S")
        retstr = GetString()
        firstChar = Left(retstr, 1)
        If (firstChar = "S") Then
            StepVal = Convert.ToInt32(Right(retstr, Len(retstr) - 1))
        End If
    End Sub

    Public Sub GetFocuserType()
        Dim retstr As String
        Dim firstChar As String
        Dim iType As Integer
        SendString("?A")
        retstr = GetString()
        firstChar = Left(retstr, 1)
        If (firstChar = "A") Then
            iType = Convert.ToInt32(Right(retstr, Len(retstr) - 1))
            ' A1 marks an absolute focuser and any other number a relative one; MoveFocuser sends
            ' moves only for absolute ones.
            If (iType = 1) Then
                MyFocuserIsAbsolute = True
            Else
                MyFocuserIsAbsolute = False
            End If

        End If
    End Sub

    Public Sub GetTempVal()
        Dim retstr As String
        Dim firstChar As String
        Dim firstbit As Integer
        Dim isneg As Boolean
        Dim iTemp As Integer

        SendString("?T")
        retstr = GetString()
        firstChar = Left(retstr, 1)
        If (firstChar = "T") Then
            ' TN/A means no sensor. Checking characters 2 to 4 first avoids converting N/A as a
            ' number.
            If (Mid(retstr, 2, 3) = "N/A") Then
                TempAvailable = False
            Else
                TempAvailable = True
                iTemp = Convert.ToInt32(Right(retstr, Len(retstr) - 1))
                ' Values above 255 are read as 16-bit two's complement: 65526 Xor 65535 is 9, plus
                ' 1 gives 10, marked negative.
                If (iTemp > 255) Then
                    iTemp = iTemp Xor 65535
                    iTemp = iTemp + 1
                    isneg = True
                Else
                    isneg = False
                End If

                ' The low bit is a half step. 10 gives 5.0, so 65526 ends as -5.0, while 51 gives
                ' 25 plus 0.5, which is 25.5.
                firstbit = iTemp And 1
                iTemp = iTemp >> 1

                TempVal = iTemp
                If (firstbit = 1) Then
                    TempVal = TempVal + 0.5
                End If

                If (isneg = True) Then
                    TempVal = TempVal * -1
                End If
            End If
        End If
    End Sub

    Private Sub SendString(ByVal sendstr As String)
        sendstr = sendstr & "#"
        ' Clearing first discards leftover input, so the next GetString reads the reply to this
        ' command.
        m_serial.ClearBuffers()
        m_serial.Transmit(sendstr)
    End Sub

    Public Sub AbortMove()
        m_serial.ClearBuffers()
        ' CH is sent without reading any reply.
        SendString("CH")
    End Sub

End Module

Module CommonModule
    Private objStreamReader As StreamReader
    Private objStreamWriter As StreamWriter
    Public ComStr As String
    Public BaudStr As String

    Public strAppPath As String

    ''' <summary>
    ''' Checks the Program Files location first, then the x86 one, so the x86 path wins if both
    ''' exist. With neither, strAppPath stays empty and ComStr keeps its previous value, and an
    ''' empty strAppPath later makes WriteFile do nothing.
    ''' </summary>
    Public Sub ReadFile()
        strAppPath = ""
        If My.Computer.FileSystem.FileExists("C:\program files\common files\ascom\focuser\eltafen.ini") Then
            strAppPath = "C:\program files\common files\ascom\focuser\"
        End If
        If My.Computer.FileSystem.FileExists("C:\program files (x86)\common files\ascom\focuser\eltafen.ini") Then
            strAppPath = "C:\program files (x86)\common files\ascom\focuser\"
        End If

        If (strAppPath = "") Then
            Exit Sub
        End If

        objStreamReader = New StreamReader(strAppPath & "EltaFen.ini")
        ' Only the first line is read; it holds the COM port string.
        ComStr = objStreamReader.ReadLine
        objStreamReader.Close()
    End Sub

    ''' <summary>
    ''' Needs an earlier ReadFile to have found the file. It overwrites that file with the single
    ''' ComStr line.
    ''' </summary>
    Public Sub WriteFile()
        If (strAppPath = "") Then
            Exit Sub
        End If

        objStreamWriter = New StreamWriter(strAppPath & "EltaFen.ini")
        objStreamWriter.WriteLine(ComStr)
        objStreamWriter.Close()
    End Sub
End Module
