' Stand-in for the ASCOM Platform's Helper.Profile (the host's COM component; no registry serves it).
' It keeps the registered drivers of each device type in the current user's registry, under
' Software\ASCOM\<device type> Drivers, one key a driver whose value is its description.
Imports Microsoft.Win32

Namespace ASCOM.Helper

    Public Class Profile

        Public Property DeviceTypeV As String

        Public Sub Register(ByVal DriverID As String, ByVal DescriptiveName As String)
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(DriverKey(DriverID))
                Key.SetValue("", DescriptiveName)
            End Using
        End Sub

        Public Sub Unregister(ByVal DriverID As String)
            Registry.CurrentUser.DeleteSubKeyTree(DriverKey(DriverID), False)
        End Sub

        Private Function DriverKey(ByVal DriverID As String) As String
            Return "Software\ASCOM\" & DeviceTypeV & " Drivers\" & DriverID
        End Function

    End Class

End Namespace
