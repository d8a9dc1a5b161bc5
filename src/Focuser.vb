' Exposes the focuser to ASCOM clients as a COM object whose properties and methods forward to the
' shared fields and serial routines in CodeModule, so every instance sees the same connection,
' position and limits. Link must be set True first: that opens the port and loads position,
' limits, type and temperature from the device. Move clamps the target and hands it to CodeModule,
' and IsMoving later reads the flags those routines update. COM registration also records the
' driver in the ASCOM profile.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports ASCOM
Imports ASCOM.Interface
Imports ASCOM.Helper

<Guid("265bca7c-3393-4e26-a719-b66419f1d5ed")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Focuser
    Implements ASCOM.Interface.IFocuser

    ''' <summary>
    ''' Driver ID used as the ASCOM profile key for both Register and Unregister, so the two must
    ''' use the same value.
    ''' </summary>
    Private Shared s_csDriverID As String = "ASCOM.EltaFen.Focuser"
    Private Shared s_csDriverDescription As String = "EltaFen Focuser"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Shared by the COM register and unregister hooks. It sets the profile's device type to
    ''' Focuser before Register or Unregister so the entry goes under focusers. It then releases the
    ''' COM profile object and swallows any release error, so registration itself does not fail.
    ''' </summary>
    Private Shared Sub RegUnregASCOM(ByVal bRegister As Boolean)

        Dim P As New Profile

        P.DeviceTypeV = "Focuser"
        If (bRegister) Then
            P.Register(s_csDriverID, s_csDriverDescription)
        Else
            P.Unregister(s_csDriverID)
        End If

        Try
            Marshal.ReleaseComObject(P)
        Catch ex As Exception
            'Catch and ignore ALL exceptions - this prevents errors in the Register and UnRegister functions
        End Try

        P = Nothing

    End Sub

    ''' <summary>
    ''' Called by the COM registration tooling when the assembly is registered; the Type argument is
    ''' ignored.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterASCOM(ByVal T As Type)

        RegUnregASCOM(True)

    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterASCOM(ByVal T As Type)

        RegUnregASCOM(False)

    End Sub

    Public ReadOnly Property Absolute() As Boolean Implements ASCOM.Interface.IFocuser.Absolute
        Get
            Absolute = CodeModule.MyFocuserIsAbsolute
        End Get
    End Property

    Public Sub Halt() Implements ASCOM.Interface.IFocuser.Halt
        ' The stop command is sent only when a move is flagged; otherwise Halt does nothing.
        If (MyFocuserIsMoving = True) Then
            CodeModule.AbortMove()
        End If
    End Sub

    Public ReadOnly Property IsMoving() As Boolean Implements ASCOM.Interface.IFocuser.IsMoving
        Get
            ' MoveDone is cleared on every read so a True left from an earlier move cannot end the
            ' current one. CheckMoveEnded sets it again only after the serial wait loop has seen
            ' DONE.
            CodeModule.MoveDone = False
            If (MyFocuserIsMoving = True) Then
                CodeModule.CheckMoveEnded()
            End If

            If (CodeModule.MoveDone = True) Then
                MyFocuserIsMoving = False
            End If

            IsMoving = CodeModule.MyFocuserIsMoving

        End Get
    End Property

    Public Property Link() As Boolean Implements ASCOM.Interface.IFocuser.Link
        Get
            Link = CodeModule.MyFocuserIsConnected
        End Get
        Set(ByVal Value As Boolean)
            ' True connects when not yet linked; False closes the port and unlinks.
            If (Value = False) Then
                ' Only the port is closed here. The next True reopens it through ConnectFocuser,
                ' which repeats the handshake and reloads device data.
                CodeModule.m_serial.Connected = False
                MyFocuserIsConnected = False
            ElseIf (MyFocuserIsConnected = False) Then
                ' Stays unlinked if the device does not answer OK to the handshake.
                CodeModule.ConnectFocuser()
            End If
        End Set
    End Property

    Public ReadOnly Property MaxIncrement() As Integer Implements ASCOM.Interface.IFocuser.MaxIncrement
        Get
            MaxIncrement = CodeModule.MaxInc
        End Get
    End Property

    Public ReadOnly Property MaxStep() As Integer Implements ASCOM.Interface.IFocuser.MaxStep
        Get
            MaxStep = CodeModule.MaxVal
        End Get
    End Property

    Public Sub Move(ByVal val As Integer) Implements ASCOM.Interface.IFocuser.Move
        ' Flagged before the clamp and the serial exchange, so IsMoving reports motion until
        ' CheckMoveEnded clears it.
        CodeModule.MyFocuserIsMoving = True
        ' Clamps the target into 0..MaxStep: -50 becomes 0, and with MaxVal 10000 a target of
        ' 12000 becomes 10000.
        If (val < 0) Then
            val = 0
        End If
        If (val > CodeModule.MaxVal) Then
            val = CodeModule.MaxVal
        End If
        CodeModule.MoveFocuser(val)
    End Sub
    Public ReadOnly Property Position() As Integer Implements ASCOM.Interface.IFocuser.Position
        Get
            ' Returns the value cached by the last ?P query, made at connect or when a move
            ' finishes; reading it sends nothing to the device.
            Position = CodeModule.CurPos
        End Get
    End Property

    Public Sub SetupDialog() Implements ASCOM.Interface.IFocuser.SetupDialog
        ' Launch the configuration dialog box
        Dim dlg As New SetupDialogForm
        ' Modal, so this returns only once the user closes the form.
        dlg.ShowDialog()
    End Sub

    Public ReadOnly Property StepSize() As Double Implements ASCOM.Interface.IFocuser.StepSize
        Get
            StepSize = CodeModule.StepVal
        End Get
    End Property

    Public Property TempComp() As Boolean Implements ASCOM.Interface.IFocuser.TempComp
        Get
            ' Temperature compensation is not supported: reads always return False and any write
            ' throws.
            TempComp = False
        End Get
        Set(ByVal Value As Boolean)
            Throw New PropertyNotImplementedException("TempComp", True)
        End Set
    End Property

    Public ReadOnly Property TempCompAvailable() As Boolean Implements ASCOM.Interface.IFocuser.TempCompAvailable
        Get
            TempCompAvailable = False
        End Get
    End Property

    Public ReadOnly Property Temperature() As Double Implements ASCOM.Interface.IFocuser.Temperature
        Get
            ' Retrieve the device temperature
            CodeModule.GetTempVal()
            ' GetTempVal queries the device on every read. A TN/A reply clears TempAvailable, so
            ' the property throws rather than returning TempVal.
            If (CodeModule.TempAvailable) Then
                Temperature = CodeModule.TempVal
            Else
                Throw New ASCOM.PropertyNotImplementedException("Temperature", False)
            End If

        End Get
    End Property

End Class
