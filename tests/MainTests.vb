''' <summary>The jobs of the main screen, through FrmMain as the program starts it.</summary>
Public Class MainTests
    ''' <summary>
    ''' Heure and Jour are read once when the test object is built. Jour is DayOfWeek (0 is Sunday)
    ''' and serves as the second index of EventHeure.
    ''' </summary>
    Private Heure As Integer = Now.Hour
    Private Jour As Integer = Now.DayOfWeek

    ''' <summary>A week that turns the phone on at the next hour, saved as profile 0's.</summary>
    Private Sub PhoneALHeureSuivante()
        ' HeureSuivante adds hours to Today, so from Saturday 23:xx this sets hour 0 of day 0.
        EventHeure(HeureSuivante.Hour, HeureSuivante.DayOfWeek).Phone = 1
        SaveTiming()
    End Sub

    <Fact>
    Sub StartReadsTheWeekAppliesTheHourAndSchedulesTheNextChange()
        FreshStart()
        WirelessTimeActif = True
        PhoneALHeureSuivante()
        Dim Form As FrmMain = Nothing
        ' Ouvre runs inside Sortie so the start's TAPI and run-at-time lines are captured.
        Dim Console As String = Sortie(Sub() Form = Ouvre())
        Assert.True(IO.File.Exists(IO.Path.Combine(AppPath, "ConfigS.XML")))
        Assert.True(CompatiblePhone And CompatibleBT And CompatibleWiFi)
        ' The current hour plans the phone off, so the start switches the cellular line to
        ' minimum.
        Assert.Contains("Cellular Line equipment state LINEEQUIPSTATE_MINIMUM", Console)
        Assert.Contains("WirelessTimeDo.exe at " & HeureSuivante.ToString("yyyy-MM-dd HH:mm:ss"), Console)
        Assert.Equal(HeureSuivante, ProchainEvent, TimeSpan.FromSeconds(1))
        ' The current hour's phone cell shows the off icon: the pixel one in from the icon's
        ' corner matches ImPhone32Off's top-left pixel.
        Assert.Equal(ImPhone32Off.GetPixel(0, 0), ImTableauHeure.GetPixel(EventHeure(Heure, Jour).PhoneX + 1, EventHeure(Heure, Jour).PhoneY + 1))
        Form.Dispose()
        ' A skin folder without the Wi-Fi off icon still loads the other skins.
        Dim Icone As String = IO.Path.Combine(AppPath, "Skins", "ImWifi32Off.png")
        ' The icon is renamed away and restored in Finally, so later tests still find the full
        ' skin folder.
        IO.File.Move(Icone, Icone & ".bak")
        Try
            ImConfig = Nothing
            LoadImageFiles()
            Assert.NotNull(ImConfig)
        Finally
            IO.File.Move(Icone & ".bak", Icone)
        End Try
    End Sub

    <Fact>
    Sub ClockIsRebuiltEachTickAndTheTempoDotBlinks()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        TimeTempoActif = True
        TimeTempo = Now.AddHours(1)
        Tick(Form)
        ' After a tick the clock is six digits and two separators wide, as in "hh:mm:ss".
        Assert.Equal(6 * Im0.Width + 2 * ImH.Width, ImHeure.Width)
        ' Clignotant flips on each tick while a tempo runs.
        Assert.True(Champ(Form, "Clignotant"))
        Tick(Form)
        Assert.False(Champ(Form, "Clignotant"))
        Assert.True(TimeTempoActif)
        Form.Dispose()
    End Sub

    <Fact>
    Sub GridScrollsByDragAndKeysWithinTheImage()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        ' Under Xvfb the pointer's first move has already scrolled the grid: start again.
        Champ(Form, "PosY", 0)
        Form.Refresh()
        ' Visible is the working-area height minus HautPage, which is the smallest PosY the scroll
        ' allows.
        Dim Visible As Integer = Screen.PrimaryScreen.WorkingArea.Height - Champ(Form, "HautPage")
        Dim Depart As Integer = Champ(Form, "PosY")
        Assert.InRange(Depart, Visible, ImTableauHeure.Height - 31)
        Declenche(Form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 200, 0))
        Declenche(Form, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 100, 210, 0))
        ' Dragging the pointer 10 px down adds 10 to PosY.
        Assert.Equal(Depart + 10, CInt(Champ(Form, "PosY")))
        Declenche(Form, "OnKeyDown", New KeyEventArgs(Keys.Up))
        ' Up adds 21 to PosY here, from +10 to +31, and Down takes the 21 back.
        Assert.Equal(Depart + 31, CInt(Champ(Form, "PosY")))
        Declenche(Form, "OnKeyDown", New KeyEventArgs(Keys.Down))
        Assert.Equal(Depart + 10, CInt(Champ(Form, "PosY")))
        Declenche(Form, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 100, 5000, 0))
        ' A huge drag stops at the image height, and one the other way stops at Visible.
        Assert.Equal(ImTableauHeure.Height, CInt(Champ(Form, "PosY")))
        Declenche(Form, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 100, -5000, 0))
        Assert.Equal(Visible, CInt(Champ(Form, "PosY")))
        Form.Dispose()
    End Sub

    <Fact>
    Sub ArrowsCycleEightPagesAndKeysSeven()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        JourEnCours = 7
        ' A tap near the right edge just below the clock row moves from page 7 (all days) around
        ' to page 0.
        Tape(Form, Screen.PrimaryScreen.WorkingArea.Width - 10, Im0.Height + 15)
        Assert.Equal(0, JourEnCours)
        Tape(Form, 10, Im0.Height + 15)
        Assert.Equal(7, JourEnCours)
        JourEnCours = 0
        ' The arrow keys cycle through pages 0 to 6 only: Left from 0 gives 6.
        Declenche(Form, "OnKeyDown", New KeyEventArgs(Keys.Left))
        Assert.Equal(6, JourEnCours)
        Declenche(Form, "OnKeyDown", New KeyEventArgs(Keys.Right))
        Assert.Equal(0, JourEnCours)
        ' After the key presses, the refresh flag is cleared and the slide offset is back to 0.
        Assert.False(RefreshTableauHeure)
        Assert.Equal(0, Champ(Form, "AnimXEnCours"))
        Form.Dispose()
    End Sub

    <Fact>
    Sub TappingAnHourEditsSavesUnderTheProfileAppliesAndReschedules()
        FreshStart()
        WirelessTimeActif = True
        ' Profile 3 makes the save land under a key other than profile 0's.
        NumProfile = 3
        Dim Form As FrmMain = Ouvre()
        ' Tapping the current hour's phone icon sets it to 1, applies it at once (full power) and
        ' reschedules for the next hour.
        Dim Console As String = Sortie(Sub() TapeIcone(Form, EventHeure(Heure, Jour).PhoneX, EventHeure(Heure, Jour).PhoneY))
        Assert.Equal(1, EventHeure(Heure, Jour).Phone)
        Assert.Contains("equipment state LINEEQUIPSTATE_FULL", Console)
        Assert.Equal(HeureSuivante, ProchainEvent, TimeSpan.FromSeconds(1))
        ReloadConfig()
        EventHeure(Heure, Jour).Phone = 0
        LoadTiming()
        Assert.Equal(1, EventHeure(Heure, Jour).Phone)
        NumProfile = 0
        LoadTiming()
        Assert.Equal(0, EventHeure(Heure, Jour).Phone)
        Form.Dispose()
    End Sub

    <Fact>
    Sub EachRadioCyclesItsStatesAndTheRingerSkipsOne()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        Dim Vus As New List(Of String)
        ' Each pass taps the four icons of 4 h today. Phone and Wi-Fi alternate 1, 0, 1, Bluetooth
        ' steps 1, 2, 0, and the ringer goes 2, 3, 0, never taking 1.
        For i As Integer = 1 To 3
            TapeIcone(Form, EventHeure(4, Jour).PhoneX, EventHeure(4, Jour).PhoneY)
            TapeIcone(Form, EventHeure(4, Jour).BTX, EventHeure(4, Jour).BTY)
            TapeIcone(Form, EventHeure(4, Jour).WifiX, EventHeure(4, Jour).WifiY)
            TapeIcone(Form, EventHeure(4, Jour).SonnerieX, EventHeure(4, Jour).SonnerieY)
            Vus.Add(EventHeure(4, Jour).Phone & EventHeure(4, Jour).BT & EventHeure(4, Jour).Wifi & EventHeure(4, Jour).Sonnerie)
        Next
        Assert.Equal({"1112", "0203", "1010"}, Vus)
        Form.Dispose()
    End Sub

    <Fact>
    Sub AllDaysPageCopiesTheHourToEachDay()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        JourEnCours = 7
        ' The flag makes Refresh rebuild the grid for page 7, so the icon positions tapped are
        ' that page's.
        RefreshTableauHeure = True
        Form.Refresh()
        ' A tap on page 7 copies the hour's value into every day, 0 to 7, and leaves other hours
        ' alone.
        TapeIcone(Form, EventHeure(9, 7).BTX, EventHeure(9, 7).BTY)
        For d As Integer = 0 To 7
            Assert.Equal(1, EventHeure(9, d).BT)
        Next
        Assert.Equal(0, EventHeure(8, 3).BT)
        Form.Dispose()
    End Sub

    <Fact>
    Sub RadioTheDeviceLacksIsNotEdited()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        ' Cleared after Ouvre, so the start's device detection cannot set it back.
        CompatibleWiFi = False
        TapeIcone(Form, EventHeure(4, Jour).WifiX, EventHeure(4, Jour).WifiY)
        Assert.Equal(0, EventHeure(4, Jour).Wifi)
        Form.Dispose()
    End Sub

    <Fact>
    Sub OnOffButtonTogglesAppliesSchedulesAndSaves()
        FreshStart()
        PhoneALHeureSuivante()
        Dim Form As FrmMain = Ouvre()
        ' The on/off button sits near the right edge in the clock row.
        Dim Bouton As Integer = Screen.PrimaryScreen.WorkingArea.Width - 10
        Dim Console As String = Sortie(Sub() Tape(Form, Bouton, 20))
        Assert.True(WirelessTimeActif)
        Assert.Contains("LINEEQUIPSTATE_MINIMUM", Console)
        Assert.Equal(HeureSuivante, ProchainEvent, TimeSpan.FromSeconds(1))
        ReloadConfig()
        Assert.Equal(True, LoadConfig(False, "WirelessTimeActif"))
        ' Switching off makes no TAPI call, clears the run-at-time request and leaves
        ' ProchainEvent unset.
        Console = Sortie(Sub() Tape(Form, Bouton, 20))
        Assert.False(WirelessTimeActif)
        Assert.DoesNotContain("TAPI", Console)
        Assert.Contains("WirelessTimeDo.exe cleared", Console)
        Assert.Equal(Nothing, ProchainEvent)
        Form.Dispose()
    End Sub

    <Fact>
    Sub ClockTapTellsTheNextChange()
        FreshStart()
        WirelessTimeActif = True
        PhoneALHeureSuivante()
        Dim Form As FrmMain = Ouvre()
        ' The clock lies over the Bluetooth column: its tap edits no hidden hour above the grid.
        Champ(Form, "PosY", ImTableauHeure.Height - EventHeure(5, Jour).BTY - Champ(Form, "HautPage") + 10)
        Dim Texte As String = Message(Form)
        Assert.Equal(0, EventHeure(5, Jour).BT)
        Assert.Contains("Prochain Evénement:" & RetourLigne & HeureSuivante.ToLongTimeString & RetourLigne & HeureSuivante.ToLongDateString, Texte)
        Assert.StartsWith(Version, Texte)
        Form.Dispose()
    End Sub

    <Fact>
    Sub NewHourAppliesThePlanAndLogsTheNextChange()
        FreshStart()
        WirelessTimeActif = True
        EventHeure(Heure, Jour).Phone = 1
        SaveTiming()
        Dim Form As FrmMain = Ouvre()
        ' Setting HeurePre one hour back, with 0 wrapping to 23, makes the next tick see a new
        ' hour.
        Champ(Form, "HeurePre", (Heure + 23) Mod 24)
        ' The plan in memory now differs from the one applied at start, so the tick's switch to
        ' minimum shows that it applies the plan held in memory.
        EventHeure(Heure, Jour).Phone = 0
        Dim Console As String = Sortie(Sub() Tick(Form))
        Assert.Equal(Heure, Champ(Form, "HeurePre"))
        Assert.Contains("LINEEQUIPSTATE_MINIMUM", Console)
        ' A new hour writes the next scheduled change to LogEvents.txt.
        Assert.Contains(":Prog pour :" & HeureSuivante.ToShortDateString & " " & HeureSuivante.ToShortTimeString, Journal)
        Form.Dispose()
    End Sub

    <Fact>
    Sub ClosingSavesTheSettingsOnce()
        FreshStart()
        Dim Form As FrmMain = Ouvre()
        ' Changed after start, so it can only reach the file if closing saves it.
        LangueEnCours = 1
        Form.Close()
        Assert.True(Form.IsDisposed)
        ReloadConfig()
        Assert.Equal(1, LoadConfig(0, "LangueEnCours"))
    End Sub
End Class
