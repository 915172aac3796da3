''' <summary>
''' Maps the program's global variables onto named entries in the configuration store.
''' ChargesToutesVariables reads each variable through LoadConfig, passing its current value as both
''' default and type hint; SauveToutesVariables writes them back and then flushes the file once.
''' LoadTiming and SaveTiming pack the hourly schedule of the current profile into one digit string
''' under a key built from NumProfile, so NumProfile must be loaded before either is called.
''' </summary>
Module ModDataConfigVariables
    Public Sub ChargesToutesVariables()

        ' There is one key per profile index, from 0 to 5.
        For x As Integer = 0 To 5
            NomProfile(x) = LoadConfig(NomProfile(x), "NomProfile" & Format(x, ""))
        Next
        ' The current day comes from the clock and is never stored.
        JourEnCours = Now.DayOfWeek
        WirelessTimeActif = LoadConfig(WirelessTimeActif, "WirelessTimeActif")
        NumProfile = LoadConfig(NumProfile, "NumProfile")
        LangueEnCours = LoadConfig(LangueEnCours, "LangueEnCours")

        TimeTempoActif = LoadConfig(TimeTempoActif, "TimeTempoActif")
        TimeTempo = LoadConfig(TimeTempo, "TimeTempo")
        ProchainEvent = LoadConfig(ProchainEvent, "ProchainEvent")
        EventEnCours.Phone = LoadConfig(EventEnCours.Phone, "EnCoursPhone")
        EventEnCours.BT = LoadConfig(EventEnCours.BT, "EnCoursBT")
        EventEnCours.Wifi = LoadConfig(EventEnCours.Wifi, "EnCoursWiFi")
        EventEnCours.Sonnerie = LoadConfig(EventEnCours.Sonnerie, "EnCoursSound")

    End Sub

    Public Sub SauveToutesVariables()

        For x As Integer = 0 To 5
            SaveConfig(NomProfile(x), "NomProfile" & Format(x, ""))
        Next
        SaveConfig(WirelessTimeActif, "WirelessTimeActif")
        SaveConfig(NumProfile, "NumProfile")
        SaveConfig(LangueEnCours, "LangueEnCours")


        SaveConfig(TimeTempoActif, "TimeTempoActif")
        SaveConfig(TimeTempo, "TimeTempo")
        SaveConfig(ProchainEvent, "ProchainEvent")
        SaveConfig(EventEnCours.Phone, "EnCoursPhone")
        SaveConfig(EventEnCours.BT, "EnCoursBT")
        SaveConfig(EventEnCours.Wifi, "EnCoursWiFi")
        SaveConfig(EventEnCours.Sonnerie, "EnCoursSound")

        ' SaveConfig only updates the table, so this single call writes every entry to disk.
        SauveConfig()
    End Sub

    Public Sub LoadTiming()
        Dim i, j As Integer
        Dim Result As String = ""
        Dim Deplace As Integer = 1
        ' The empty default selects the String branch of LoadConfig, and it is recorded as the
        ' entry when none exists.
        Result = LoadConfig(Result, "Timing" & NumProfile.ToString)
        If Result.Length > 0 Then
            ' The layout is 8 by 24 slots of 4 characters each, 768 in all, with i varying
            ' fastest; for example, slot j=1, i=0 starts at position 1 + 24*4 = 97.
            For j = 0 To 7
                For i = 0 To 23
                    EventHeure(i, j).Phone = Mid(Result, Deplace, 1)
                    EventHeure(i, j).BT = Mid(Result, Deplace + 1, 1)
                    EventHeure(i, j).Wifi = Mid(Result, Deplace + 2, 1)
                    EventHeure(i, j).Sonnerie = Mid(Result, Deplace + 3, 1)
                    Deplace += 4
                Next
            Next
        Else
            ' When no schedule is stored, every slot is cleared.
            For j = 0 To 7
                For i = 0 To 23
                    EventHeure(i, j).Phone = 0
                    EventHeure(i, j).BT = 0
                    EventHeure(i, j).Wifi = 0
                    EventHeure(i, j).Sonnerie = 0
                    Deplace += 4
                Next
            Next
        End If
    End Sub
    Public Sub SaveTiming()
        Dim i, j As Integer
        Dim Result As String = ""
        For j = 0 To 7
            For i = 0 To 23
                ' The layout assumes each field is one digit from 0 to 9; a longer value would
                ' shift every later slot.
                Result &= Format(EventHeure(i, j).Phone, "0")
                Result &= Format(EventHeure(i, j).BT, "0")
                Result &= Format(EventHeure(i, j).Wifi, "0")
                Result &= Format(EventHeure(i, j).Sonnerie, "0")
            Next
        Next
        ' The key follows the current NumProfile, and SauveConfig writes the file at once.
        SaveConfig(Result, "Timing" & NumProfile.ToString)
        SauveConfig()
    End Sub


End Module
