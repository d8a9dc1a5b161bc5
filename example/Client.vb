' An example ASCOM client: it creates the driver as astronomy programs do and calls it, one command a
' line from standard input, printing each result or the driver's error.
Module Client

    ''' <summary>
    ''' Every line runs against the one driver created here, so a link made by one line holds for
    ''' the lines that follow. ReadLine returns Nothing at the end of input, which ends the loop. A
    ''' failing command prints only its exception message, and the loop goes on to the next line.
    ''' </summary>
    Sub Main()
        Dim driver As IFocuser = CreateObject("ASCOM.EltaFen.Focuser")
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Try
                ' The line is lowercased and split on single spaces, so "Link True" becomes
                ' {"link", "true"}. Two spaces in a row give an empty word, which makes CInt or
                ' CBool throw.
                Console.WriteLine(Run(driver, line.Trim().ToLower().Split(" "c)))
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
            line = Console.ReadLine()
        End While
    End Sub

    ''' <summary>
    ''' Split always returns at least one element, so words(0) exists. An empty line gives "", which
    ''' matches no case and falls through to the usage text.
    ''' </summary>
    Private Function Run(ByVal driver As IFocuser, ByVal words As String()) As Object
        Select Case words(0)
            Case "register"
                ASCOM.EltaFen.Focuser.RegisterASCOM(GetType(ASCOM.EltaFen.Focuser))
                Return "registered"
            Case "unregister"
                ASCOM.EltaFen.Focuser.UnregisterASCOM(GetType(ASCOM.EltaFen.Focuser))
                Return "unregistered"
            Case "link"
                ' With no argument, link only reads the state. CBool accepts "true", "false" and
                ' numbers; any other word throws, and Main prints the message.
                If words.Length > 1 Then
                    driver.Link = CBool(words(1))
                End If
                Return driver.Link
            Case "position"
                Return driver.Position
            Case "maxstep"
                Return driver.MaxStep
            Case "maxincrement"
                Return driver.MaxIncrement
            Case "stepsize"
                Return driver.StepSize
            Case "absolute"
                Return driver.Absolute
            Case "move"
                ' "move" with no number fails on words(1), and Main prints that error.
                driver.Move(CInt(words(1)))
                Return "moved"
            Case "ismoving"
                Return driver.IsMoving
            Case "halt"
                driver.Halt()
                Return "halted"
            Case "temperature"
                Return driver.Temperature
            Case "tempcomp"
                If words.Length > 1 Then
                    driver.TempComp = CBool(words(1))
                End If
                Return driver.TempComp
            Case "tempcompavailable"
                Return driver.TempCompAvailable
            Case "setup"
                driver.SetupDialog()
                Return "setup closed"
        End Select
        Return "commands: register, unregister, link [true|false], position, maxstep, maxincrement, stepsize, absolute, move N, ismoving, halt, temperature, tempcomp [true|false], tempcompavailable, setup"
    End Function

End Module
