' Stand-in for the ASCOM Platform's exceptions (the host's library; no registry serves it): the ones
' the driver throws, each with a message that says what failed.

Namespace ASCOM

    Public Class MethodNotImplementedException
        Inherits Exception

        Public Sub New(ByVal Method As String)
            MyBase.New("Method " & Method & " is not implemented in this driver.")
        End Sub
    End Class

    Public Class PropertyNotImplementedException
        Inherits Exception

        Public Sub New(ByVal PropertyName As String, ByVal AccessorSet As Boolean)
            MyBase.New("Property " & If(AccessorSet, "write ", "read ") & PropertyName & " is not implemented in this driver.")
        End Sub
    End Class

    Public Class InvalidValueException
        Inherits Exception

        Public Sub New(ByVal PropertyOrMethod As String, ByVal Value As String, ByVal Range As String)
            MyBase.New(PropertyOrMethod & ": " & Value & " is not a valid value. The valid range is " & Range & ".")
        End Sub
    End Class

    Public Class NotConnectedException
        Inherits Exception

        Public Sub New()
            MyBase.New("The operation needs a connection, and the driver is not connected.")
        End Sub
    End Class

End Namespace
