' Stand-in for the ASCOM platform: the focuser interface, with the members that the driver implements.
Namespace [Interface]

    Public Interface IFocuser
        ReadOnly Property Absolute() As Boolean
        Sub Halt()
        ReadOnly Property IsMoving() As Boolean
        Property Link() As Boolean
        ReadOnly Property MaxIncrement() As Integer
        ReadOnly Property MaxStep() As Integer
        Sub Move(ByVal val As Integer)
        ReadOnly Property Position() As Integer
        Sub SetupDialog()
        ReadOnly Property StepSize() As Double
        Property TempComp() As Boolean
        ReadOnly Property TempCompAvailable() As Boolean
        ReadOnly Property Temperature() As Double
    End Interface

End Namespace
