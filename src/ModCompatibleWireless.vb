''' <summary>
''' Sets three shared flags by scanning the value names under a power-state key of the local-machine
''' registry, matching case-insensitively: a name containing a fixed GUID string sets
''' CompatibleWiFi, one containing "Bluetooth" sets CompatibleBT, and one containing "Wireless" sets
''' CompatiblePhone. Flags are only ever set True here, never cleared, and every name is echoed to
''' the console.
''' </summary>
Module ModCompatibleWireless
    Public CompatiblePhone As Boolean
    Public CompatibleBT As Boolean
    Public CompatibleWiFi As Boolean
    Public Sub TestCompatibleWireless()
        Dim CurrentLocation As String = "System\CurrentControlSet\Control\Power\State"
        Dim Valeurs As String
        Dim Cle As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CurrentLocation, True)
        Dim strings() As String = Cle.GetValueNames()
        For Each Valeurs In strings
            Console.WriteLine(vbCrLf & Valeurs)
            If InStr(Valeurs, "{98C5250D-C29A-4985-AE5F-AFE5367E5006}", CompareMethod.Text) > 0 Then
                CompatibleWiFi = True
            End If
            If InStr(Valeurs, "Bluetooth", CompareMethod.Text) > 0 Then
                CompatibleBT = True
            End If
            If InStr(Valeurs, "Wireless", CompareMethod.Text) > 0 Then
                CompatiblePhone = True
            End If
        Next
        Cle.Close()
    End Sub
End Module
