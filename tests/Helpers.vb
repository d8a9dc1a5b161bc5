<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The focuser device stand-in in a process of its own, with the commands that it prints.
''' </summary>
Friend Class Device
    Implements IDisposable

    Private ReadOnly m_process As Process
    Private ReadOnly m_lines As New List(Of String)
    Private ReadOnly m_port As Integer

    Public Sub New(ByVal port As Integer, ByVal temperature As String)
        m_port = port
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FocuserDevice.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & port & " " & temperature)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        m_process = Process.Start(info)
        AddHandler m_process.OutputDataReceived, AddressOf Received
        m_process.BeginOutputReadLine()
        Assert.True(Printed("Focuser device on COM port " & port & ", temperature " & temperature))
    End Sub

    Private Sub Received(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock m_lines
            m_lines.Add(e.Data)
        End SyncLock
    End Sub

    ''' <summary>Whether the device prints this line within a few seconds.</summary>
    Public Function Printed(ByVal line As String) As Boolean
        For i As Integer = 1 To 50
            SyncLock m_lines
                If m_lines.Contains(line) Then
                    Return True
                End If
            End SyncLock
            Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>Points the settings file at this device, drops the link that every driver shares, and links a new driver to it.</summary>
    Public Function Connect() As IFocuser
        SettingsFile.LayDown(SettingsFile.Folder, m_port)
        Dim driver As IFocuser = CreateObject("ASCOM.EltaFen.Focuser")
        driver.Link = False
        driver.Link = True
        Return driver
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        CodeModule.m_serial.Connected = False
        m_process.Kill()
        m_process.WaitForExit()
    End Sub
End Class

''' <summary>
''' The settings file in the working directory, under the Windows names that the driver uses;
''' eltafen.ini links to EltaFen.ini, as Windows ignores case.
''' </summary>
Friend Module SettingsFile
    Public Const Folder As String = "C:\program files\common files\ascom\focuser\"
    Public Const FolderX86 As String = "C:\program files (x86)\common files\ascom\focuser\"

    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkPath As String) As Integer

    Public Sub LayDown(ByVal folder As String, ByVal port As Integer)
        File.WriteAllText(folder & "EltaFen.ini", port & vbCrLf)
        File.Delete(folder & "eltafen.ini")
        symlink(folder & "EltaFen.ini", folder & "eltafen.ini")
    End Sub

    Public Function Port(ByVal folder As String) As String
        Return File.ReadAllLines(folder & "EltaFen.ini")(0).Trim()
    End Function

    Public Sub Remove()
        For Each name As String In {Folder & "EltaFen.ini", Folder & "eltafen.ini", FolderX86 & "EltaFen.ini", FolderX86 & "eltafen.ini"}
            File.Delete(name)
        Next
    End Sub
End Module
