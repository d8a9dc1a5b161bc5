' Stand-in for the ASCOM platform: the exception a driver throws for a property it does not offer.
Public Class PropertyNotImplementedException
    Inherits Exception

    Public Sub New(ByVal propertyName As String, ByVal accessorSet As Boolean)
        MyBase.New("Property " & propertyName & If(accessorSet, " write", " read") & " is not implemented in this driver.")
    End Sub

End Class
