' Switches the Wi-Fi adapter on and off and declares the Bluetooth mode call. RecupClefWiFi finds
' the adapter's power name by scanning the value names under the power State registry key for one
' containing a fixed GUID. wifi_power_on and wifi_power_off pass that name first to
' DevicePowerNotify and then to SetDevicePower, with D0 or D4, and swallow any error.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Module ModWless

    Public Declare Function lineSetEquipmentState Lib "cellcore.dll" () As Long
    Public Declare Function BthSetMode Lib "BthUtil.dll" (ByVal BluetoothMode As Long) As Integer


    Public Declare Function DevicePowerNotify Lib "coredll.dll" (ByVal device As String, ByVal state As CEDEVICE_POWER_STATE, ByVal flags As Integer) As Integer
    Public Declare Function SetDevicePower Lib "coredll.dll" (ByVal pvDevice As String, ByVal df As Integer, ByVal ds As CEDEVICE_POWER_STATE) As Integer


    Public Sub wifi_power_on()
        Dim result As Integer
        Dim regkey As String = RecupClefWiFi(True)
        Try
            result = DevicePowerNotify(regkey, CEDEVICE_POWER_STATE.D0, 1)
            Application.DoEvents()
            result = SetDevicePower(regkey, 1, CEDEVICE_POWER_STATE.D0)
            Application.DoEvents()
        Catch
        End Try
    End Sub

    Public Sub wifi_power_off()
        Dim result As Integer
        Dim regkey As String = RecupClefWiFi(False)
        Try
            result = DevicePowerNotify(regkey, CEDEVICE_POWER_STATE.D4, 1)
            Application.DoEvents()
            result = SetDevicePower(regkey, 1, CEDEVICE_POWER_STATE.D4)
            Application.DoEvents()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first value name containing the GUID, compared without regard to case, or an
    ''' empty string when none matches.
    ''' </summary>
    Public Function RecupClefWiFi(ByVal Active As Boolean) As String
        Dim strGUID As String = "{98C5250D-C29A-4985-AE5F-AFE5367E5006}"
        Dim RegObj As RegistryKey
        Dim szNames() As String ' Array of value names
        Dim sz As String ' To step through the array
        Dim key As String = "System\CurrentControlSet\Control\Power\State"

        RecupClefWiFi = ""

        RegObj = Registry.LocalMachine.OpenSubKey(key, True)
        szNames = RegObj.GetValueNames
        For Each sz In szNames
            System.Console.WriteLine(ControlChars.NewLine & sz)
            If (InStr(sz, strGUID, CompareMethod.Text) > 0) Then
                RecupClefWiFi = sz
                Exit For
            End If
        Next
        RegObj.Close()
    End Function
    ''' <summary>
    ''' PwrDeviceUnspecified is -1, so D0 through D4 take 0 through 4 and PwrDeviceMaximum takes 5;
    ''' D0 is full power and D4 is off.
    ''' </summary>
    Public Enum CEDEVICE_POWER_STATE
        PwrDeviceUnspecified = -1
        D0
        D1
        D2
        D3
        D4
        PwrDeviceMaximum
    End Enum

End Module
