''' <summary>
''' Each job of the driver, called as a client calls it: through IFocuser on the class that
''' CreateObject makes, with the device stand-in on COM port 5 and the settings file naming it.
''' </summary>
Public Class FocuserTests
    Private Const Port As Integer = 5

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with no settings file. Tests
    ''' that need one lay it down themselves.
    ''' </summary>
    Public Sub New()
        SettingsFile.Remove()
    End Sub

    Private Shared Function DriverKey() As RegistryKey
        Return Registry.LocalMachine.OpenSubKey("SOFTWARE\ASCOM\Focuser Drivers\ASCOM.EltaFen.Focuser")
    End Function

    <Fact>
    Public Sub RegisterRecordsTheDriverUnderFocuser()
        Focuser.RegisterASCOM(GetType(Focuser))
        ' Registering writes the driver's key under "Focuser Drivers", with its description as the
        ' key's default value.
        Assert.Equal("EltaFen Focuser", DriverKey().GetValue(""))
    End Sub

    <Fact>
    Public Sub UnregisterRemovesTheRecord()
        Focuser.RegisterASCOM(GetType(Focuser))
        Focuser.UnregisterASCOM(GetType(Focuser))
        ' OpenSubKey returns Nothing when the key is gone.
        Assert.Null(DriverKey())
    End Sub

    <Fact>
    Public Sub LinkConnectsOnThePortFromTheSettingsFileAndFalseDisconnects()
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            Assert.True(driver.Link)
            Assert.True(device.Printed("device got ??"))
            ' Setting False twice checks that dropping a link that is already down does not fail.
            ' The shared m_serial is checked directly, because the port is module state used by
            ' every driver.
            driver.Link = False
            driver.Link = False
            Assert.False(driver.Link)
            Assert.False(CodeModule.m_serial.Connected)
            driver.Link = True
            Assert.True(driver.Link)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsTheDevicesValues()
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            Assert.Equal(5000, driver.Position)
            Assert.Equal(10000, driver.MaxStep)
            Assert.Equal(1000, driver.MaxIncrement)
            Assert.Equal(10.0, driver.StepSize)
            Assert.True(driver.Absolute)
        End Using
    End Sub

    <Fact>
    Public Sub MoveSendsTheDistanceInOrOut()
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            ' From 5000, a target of 4200 is a distance of 800 inward (CI800). From 4200, a target
            ' of 6000 is 1800 outward (CO1800).
            driver.Move(4200)
            Assert.Equal(4200, driver.Position)
            Assert.True(device.Printed("device got CI800"))
            driver.Move(6000)
            Assert.Equal(6000, driver.Position)
            Assert.True(device.Printed("device got CO1800"))
        End Using
    End Sub

    <Fact>
    Public Sub MoveClampsTheTargetToZeroAndMaxStep()
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            ' A target of 12000 is expected to stop at MaxStep, 10000, and a target of -5 to stop
            ' at 0.
            driver.Move(12000)
            Assert.Equal(10000, driver.Position)
            driver.Move(-5)
            Assert.Equal(0, driver.Position)
        End Using
    End Sub

    <Fact>
    Public Sub IsMovingIsFalseOnceTheMoveHasEnded()
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            driver.Move(4200)
            ' The move blocks until the device replies DONE, so IsMoving is expected to be false
            ' as soon as Move returns.
            Assert.False(driver.IsMoving)
            Assert.False(CodeModule.MyFocuserIsMoving)
        End Using
    End Sub

    <Fact>
    Public Sub HaltSendsCHWhileAMoveIsFlagged()
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            driver.Move(4200)
            driver.Halt()
            Assert.True(device.Printed("device got CH"))
        End Using
    End Sub

    <Theory>
    <InlineData("25.5", 25.5)>
    <InlineData("-25.5", -25.5)>
    Public Sub TemperatureDecodesHalfDegreesAndNegatives(ByVal sent As String, ByVal expected As Double)
        Using device As New Device(Port, sent)
            ' The device sends -25.5 as 65485, which the driver must decode back through two's
            ' complement.
            Assert.Equal(expected, device.Connect().Temperature)
        End Using
    End Sub

    <Fact>
    Public Sub TemperatureIsNotImplementedWithoutASensor()
        Using device As New Device(Port, "N/A")
            Dim driver As IFocuser = device.Connect()
            Assert.Throws(Of PropertyNotImplementedException)(Function() driver.Temperature)
        End Using
    End Sub

    <Fact>
    Public Sub TempCompIsNotOffered()
        ' No device is started here, so the TempComp members are expected to answer without any
        ' link.
        Dim driver As IFocuser = CreateObject("ASCOM.EltaFen.Focuser")
        Assert.False(driver.TempComp)
        Assert.False(driver.TempCompAvailable)
        Assert.Throws(Of PropertyNotImplementedException)(Sub() driver.TempComp = True)
    End Sub

    ''' <summary>Runs act on the first open form that fits, from the message loop of a modal dialog.</summary>
    Private Shared Sub OnceOpen(ByVal fits As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        ' A Windows Forms timer ticks on the message loop, so it keeps ticking while ShowDialog
        ' runs its modal loop.
        Dim timer As New System.Windows.Forms.Timer()
        timer.Interval = 100
        AddHandler timer.Tick, Sub()
                                   Dim open As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(fits)
                                   If open IsNot Nothing Then
                                       ' The timer is disposed before act runs, so act fires at
                                       ' most once, even if it opens another modal form.
                                       timer.Dispose()
                                       act(open)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub SetupDialogShowsThePortAndValuesAndOkSavesThePort()
        Dim shown As String() = Nothing
        Using device As New Device(Port, "20")
            Dim driver As IFocuser = device.Connect()
            OnceOpen(Function(f) TypeOf f Is SetupDialogForm,
                     Sub(f)
                         Dim dialog As SetupDialogForm = f
                         ' Index 6 is expected to save port 7, as the last assert checks.
                         shown = {dialog.Combo_COMPORT.SelectedItem, dialog.MaxValTxt.Text, dialog.MaxIncTxt.Text, dialog.StepSizeTxt.Text}
                         dialog.Combo_COMPORT.SelectedIndex = 6
                         dialog.OK_Button.PerformClick()
                     End Sub)
            ' SetupDialog blocks until the dialog closes, so OnceOpen has to be armed before this
            ' call.
            driver.SetupDialog()
        End Using
        Assert.Equal({"5", "10000", "1000", "10"}, shown)
        Assert.Equal("7", SettingsFile.Port(Folder))
    End Sub

    <Fact>
    Public Sub SetupDialogCancelLeavesTheFile()
        SettingsFile.LayDown(Folder, Port)
        OnceOpen(Function(f) TypeOf f Is SetupDialogForm,
                 Sub(f)
                     Dim dialog As SetupDialogForm = f
                     dialog.Combo_COMPORT.SelectedIndex = 6
                     dialog.Cancel_Button.PerformClick()
                 End Sub)
        CType(CreateObject("ASCOM.EltaFen.Focuser"), IFocuser).SetupDialog()
        Assert.Equal(CStr(Port), SettingsFile.Port(Folder))
    End Sub

    <Fact>
    Public Sub SetupDialogOkWithNoPortSelectedKeepsTheStoredPort()
        Dim failure As Exception = Nothing
        ' A stored port of 0 leaves nothing selected in the combo box when the dialog opens.
        SettingsFile.LayDown(Folder, 0)
        OnceOpen(Function(f) TypeOf f Is SetupDialogForm,
                 Sub(f)
                     Try
                         CType(f, SetupDialogForm).OK_Button.PerformClick()
                     Catch ex As Exception
                         ' Closing the form lets SetupDialog return, so a failure is reported by
                         ' the assert instead of leaving the dialog open.
                         failure = ex
                         f.Close()
                     End Try
                 End Sub)
        CType(CreateObject("ASCOM.EltaFen.Focuser"), IFocuser).SetupDialog()
        Assert.Null(failure)
        Assert.Equal("0", SettingsFile.Port(Folder))
    End Sub

    <Fact>
    Public Sub LogoClickWithNoBrowserShowsTheError()
        Dim message As Form = Nothing
        OnceOpen(Function(f) TypeOf f Is SetupDialogForm,
                 Sub(dialog)
                     ' Any second open form is taken to be the error box. It is closed at once, so
                     ' the click handler can return.
                     OnceOpen(Function(f) f IsNot dialog,
                              Sub(box)
                                  message = box
                                  box.Close()
                              End Sub)
                     ' OnClick is protected, so reflection calls it to stand in for a real click.
                     GetType(PictureBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(CType(dialog, SetupDialogForm).PictureBox1, {EventArgs.Empty})
                     dialog.Close()
                 End Sub)
        CType(CreateObject("ASCOM.EltaFen.Focuser"), IFocuser).SetupDialog()
        Assert.NotNull(message)
    End Sub

    <Fact>
    Public Sub ReadFilePrefersTheX86Folder()
        ' ReadFile checks the x86 folder second, so its port, 4, wins.
        SettingsFile.LayDown(Folder, 3)
        SettingsFile.LayDown(FolderX86, 4)
        CommonModule.ReadFile()
        Assert.Equal("4", CommonModule.ComStr)
    End Sub

    <Fact>
    Public Sub WithoutASettingsFileNothingIsReadOrWritten()
        ' ComStr is preset so the test can show that ReadFile keeps the previous value when
        ' neither folder has a file.
        CommonModule.ComStr = "7"
        CommonModule.ReadFile()
        Assert.Equal("7", CommonModule.ComStr)
        CommonModule.WriteFile()
        Assert.False(File.Exists(Folder & "EltaFen.ini") Or File.Exists(FolderX86 & "EltaFen.ini"))
    End Sub

End Class
