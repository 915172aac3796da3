''' <summary>The rules that the jobs rest on, in the modules.</summary>
Public Class RuleTests
    <Fact>
    Sub NextEventsFindsTheFirstLaterHourThatDiffers()
        FreshStart()
        WirelessTimeActif = True
        ' The current hour is applied first, so NextEvents compares later hours with that state.
        ActiveEvents()
        ' The next hour changes the ringer and the hour after it changes the phone. The first
        ' later hour that differs wins.
        EventHeure(HeureSuivante.Hour, HeureSuivante.DayOfWeek).Sonnerie = 3
        EventHeure(HeureSuivante.AddHours(1).Hour, HeureSuivante.AddHours(1).DayOfWeek).Phone = 1
        Dim Console As String = Sortie(Sub() Assert.Equal(HeureSuivante.Hour, NextEvents()))
        Assert.Equal(HeureSuivante, ProchainEvent, TimeSpan.FromSeconds(1))
        Assert.Contains("WirelessTimeDo.exe at " & HeureSuivante.ToString("yyyy-MM-dd HH:mm:ss"), Console)
        Assert.Contains(":Prog pour :" & HeureSuivante.ToShortDateString & " " & HeureSuivante.ToShortTimeString, Journal)
        ' From Saturday 23 h the search wraps to Sunday 0 h, which falls tomorrow; page 7 is not read.
        LoadTiming()
        EventHeure(0, 0).Wifi = 1
        EventHeure(5, 7).Phone = 1
        ' EventsDay and EventsHour are set to Saturday 23 h, where the search starts.
        Champ(GetType(ModGestionEvents), "EventsDay", 6)
        Champ(GetType(ModGestionEvents), "EventsHour", 23)
        ' Sunday 0 h's Wi-Fi is found. Page 7's phone at 5 h would have been earlier in the search
        ' had it been read.
        Assert.Equal(0, NextEvents())
        Assert.Equal(Today.AddDays(1), ProchainEvent, TimeSpan.FromSeconds(1))
    End Sub

    <Fact>
    Sub NothingPlannedWhenTheWeekMatchesOrWhenOff()
        FreshStart()
        WirelessTimeActif = True
        ActiveEvents()
        ' An empty week matches the applied state: the result is -1, the request is cleared and
        ' ":Annulation Events" is logged.
        Dim Console As String = Sortie(Sub() Assert.Equal(-1, NextEvents()))
        Assert.Equal(Nothing, ProchainEvent)
        Assert.Contains("WirelessTimeDo.exe cleared", Console)
        Assert.Contains(":Annulation Events", Journal)
        WirelessTimeActif = False
        ' With the program off, a planned phone-on is neither applied nor scheduled, and ":Inactif
        ' Events" is logged.
        EventHeure(Now.Hour, Now.DayOfWeek).Phone = 1
        Console = Sortie(Sub()
                             ActiveEvents()
                             Assert.Equal(-1, NextEvents())
                         End Sub)
        Assert.DoesNotContain("TAPI", Console)
        Assert.Contains("WirelessTimeDo.exe cleared", Console)
        Assert.Contains(":Inactif Events", Journal)
        Assert.Equal(0, EventEnCours.Phone)
    End Sub

    <Fact>
    Sub DeviceActionsReachTheCellularLineAndTheWifiDevice()
        FreshStart()
        Dim Console As String = Sortie(Sub()
                                           ActivePhone(0)
                                           ActivePhone(1)
                                           ActiveWifi(1)
                                           ActiveBT(2)
                                           ActiveSon(3)
                                       End Sub)
        Assert.Contains("TAPI: Cellular Line equipment state LINEEQUIPSTATE_MINIMUM", Console)
        ' Turning the phone on sets full power and then registers the line, with mode 1.
        Assert.Contains("TAPI: Cellular Line equipment state LINEEQUIPSTATE_FULL" & Environment.NewLine & "TAPI: Cellular Line registers, mode 1", Console)
        Assert.Contains("{98C5250D-C29A-4985-AE5F-AFE5367E5006}\WLAN1", Console)
        Assert.True(CompatiblePhone)
    End Sub

    <Fact>
    Sub RadiosFoundFromTheRegistryValueNames()
        Const Etat As String = "System\CurrentControlSet\Control\Power\State"
        ' Deleting the Bluetooth power-state value makes only Bluetooth undetected. Finally
        ' restores the value, set to 4.
        Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Etat, True).DeleteValue("BTH1: Bluetooth")
        Try
            CompatiblePhone = False : CompatibleBT = False : CompatibleWiFi = False
            TestCompatibleWireless()
            Assert.True(CompatiblePhone)
            Assert.False(CompatibleBT)
            Assert.True(CompatibleWiFi)
            ' RecupClefWiFi(True) returns the Wi-Fi value name found under the power-state key.
            Assert.Equal("{98C5250D-C29A-4985-AE5F-AFE5367E5006}\WLAN1", RecupClefWiFi(True))
        Finally
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Etat, True).SetValue("BTH1: Bluetooth", 4)
        End Try
    End Sub

    <Fact>
    Sub ClockImageIsTwoOrSixDigitsWide()
        FreshStart()
        LoadImageFiles()
        ' Two characters give two digit widths. "07:30:15" adds four digits and two ImH
        ' separators.
        ImageHeure("07")
        Assert.Equal(2 * Im0.Width, ImHeure.Width)
        Assert.Equal(Im0.Height, ImHeure.Height)
        ImageHeure("07:30:15")
        Assert.Equal(6 * Im0.Width + 2 * ImH.Width, ImHeure.Width)
    End Sub

    <Fact>
    Sub DayNameIsRowLeJourOfTheLanguageStrip()
        FreshStart()
        ' Each strip has eight rows 10 px high, and row n is coloured n*30: red for French, green
        ' for English.
        Dim Fr As New Bitmap(10, 80)
        Dim Us As New Bitmap(10, 80)
        For y As Integer = 0 To 79
            For x As Integer = 0 To 9
                Fr.SetPixel(x, y, Color.FromArgb(255, (y \ 10) * 30, 0, 0))
                Us.SetPixel(x, y, Color.FromArgb(255, 0, (y \ 10) * 30, 0))
            Next
        Next
        Dim Avant() As Bitmap = {ImDayFr, ImDayUs}
        ImDayFr = Fr : ImDayUs = Us
        Try
            ' Day 3 takes row 3 (red 90) across all ten lines. In English, day 7 takes row 7
            ' (green 210).
            ImageJour(3)
            Assert.Equal(New Size(10, 10), ImJour.Size)
            Assert.Equal(Color.FromArgb(255, 90, 0, 0), ImJour.GetPixel(5, 0))
            Assert.Equal(Color.FromArgb(255, 90, 0, 0), ImJour.GetPixel(5, 9))
            LangueEnCours = 1
            ImageJour(7)
            Assert.Equal(Color.FromArgb(255, 0, 210, 0), ImJour.GetPixel(5, 5))
        Finally
            ImDayFr = Avant(0) : ImDayUs = Avant(1)
        End Try
    End Sub

    <Fact>
    Sub CoupeImageCopiesThePartAtLeftAndTop()
        Dim Image As New Bitmap(50, 50)
        Image.SetPixel(5, 7, Color.Red)
        ' The 10×10 part at left 5 and top 7 is copied, so pixel (5, 7) lands at the corner.
        Dim Coupe As Bitmap = CoupeImage(Image, 5, 7, 10, 10)
        Assert.Equal(New Size(10, 10), Coupe.Size)
        Assert.Equal(Color.Red.ToArgb(), Coupe.GetPixel(0, 0).ToArgb())
        ' Pixels not set keep the new bitmap's zero alpha.
        Assert.Equal(0, Coupe.GetPixel(1, 1).A)
    End Sub

    <Fact>
    Sub TextFileReadsEachLineWithCrLfAndOneMore()
        Dim Fichier As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(Fichier, "a" & vbLf & "b")
        ' An LF-separated file reads back with CRLF after each line, plus one more CRLF at the
        ' end.
        Assert.Equal("a" & vbCrLf & "b" & vbCrLf & vbCrLf, LitFichierTexte(Fichier))
        IO.File.Delete(Fichier)
        ' Once the file is deleted, the same call returns an empty string.
        Assert.Equal("", LitFichierTexte(Fichier))
    End Sub
End Class
