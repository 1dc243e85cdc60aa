''' <summary>
''' Does the host's part for the driver. With /register or /unregister it calls the driver's COM
''' registration functions, as regasm would. Without arguments it creates the driver as a script
''' client does, then reads lines from standard input, each a member with its arguments, and calls
''' it by name: "Connected = True" sets a property, "SiteLatitude" reads one, "PulseGuide 2 500"
''' calls a method.
''' </summary>
Module Program

    Sub Main(ByVal Args() As String)
        If Args.Length = 1 AndAlso Args(0) = "/register" Then
            ASCOM.UsbGuider.Telescope.RegisterASCOM(GetType(ASCOM.UsbGuider.Telescope))
            Return
        ElseIf Args.Length = 1 AndAlso Args(0) = "/unregister" Then
            ASCOM.UsbGuider.Telescope.UnregisterASCOM(GetType(ASCOM.UsbGuider.Telescope))
            Return
        End If

        Dim Driver As Object = CreateObject("ASCOM.UsbGuider.Telescope")
        Dim Line As String = Console.ReadLine()
        Do While Line IsNot Nothing
            Try
                If Line.Contains("=") Then
                    Dim Parts() As String = Line.Split("="c)
                    CallByName(Driver, Parts(0).Trim(), CallType.Let, Parts(1).Trim())
                ElseIf Line.Trim() <> "" Then
                    Dim Words() As String = Line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim Arguments(Words.Length - 2) As Object
                    Array.Copy(Words, 1, Arguments, 0, Words.Length - 1)
                    Dim Result As Object = CallByName(Driver, Words(0), CallType.Method, Arguments)
                    If Result IsNot Nothing Then Console.WriteLine(Result)
                End If
            Catch ex As Exception
                Do While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                    ex = ex.InnerException
                Loop
                Console.WriteLine(ex.Message)
            End Try
            Line = Console.ReadLine()
        Loop
    End Sub

End Module
