''' <summary>The jobs of the config dialog, opened as the program opens it or on its own.</summary>
Public Class ConfigFormTests
    ''' <summary>
    ''' Shows the dialog modelessly so the test can drive its controls directly, without the
    ''' Application.Idle hook that a modal dialog opened from FrmMain needs.
    ''' </summary>
    Private Function Dialogue() As FrmConfig
        Dim Form As New FrmConfig
        Form.Show()
        Return Form
    End Function

    <Fact>
    Sub OkTempoAppliesThePickedStatesUntilNowPlusTheDelay()
        FreshStart()
        WirelessTimeActif = True
        Dim Main As FrmMain = Ouvre()
        ' This is Now with its seconds dropped, plus 90 minutes. At 14:37:42 it gives 16:07:00,
        ' the end that a 1 h 30 delay should produce.
        Dim Debut As Date = Now.AddSeconds(-Now.Second).AddMinutes(90)
        ' Registered before the tap on the main screen, so it runs on the first idle after the
        ' modal FrmConfig becomes visible.
        QuandOuvert(Of FrmConfig)(Sub(f)
                                      f.Refresh()
                                      Tape(f, 10, 10)
                                      ' The picker's time of day is the delay, so Today plus 90
                                      ' minutes means 1 h 30 from now.
                                      f.DateTimePicker1.Value = Today.AddMinutes(90)
                                      f.Button1.PerformClick()
                                  End Sub)
        ' Tapping (10, 10) on the main screen opens the dialog. The console text holds every TAPI
        ' and run-at-time call made until it closes.
        Dim Console As String = Sortie(Sub() Tape(Main, 10, 10))
        Assert.True(TimeTempoActif)
        ' The 61-second tolerance covers a minute turning between computing Debut and the click.
        Assert.Equal(Debut, TimeTempo, TimeSpan.FromSeconds(61))
        Assert.Equal(0, TimeTempo.Second)
        ' While a tempo runs, the scheduled wake-up is the tempo's end rather than the plan's next
        ' hour.
        Assert.Equal(TimeTempo, ProchainEvent)
        Assert.Equal(1, EventEnCours.Phone)
        Assert.Contains("LINEEQUIPSTATE_FULL", Console)
        Assert.Contains("WirelessTimeDo.exe at " & TimeTempo.ToString("yyyy-MM-dd HH:mm:ss"), Console)
        ' Forces a fresh read of Config.XML, so the flag is shown to have been saved by OK and not
        ' only held in memory.
        ReloadConfig()
        Assert.Equal(True, LoadConfig(False, "TimeTempoActif"))
        Main.Dispose()
    End Sub

    <Fact>
    Sub ZeroDelayMeansTwentyFourHours()
        FreshStart()
        Dim Form As FrmConfig = Dialogue()
        ' A picker set to midnight is a zero delay, which the dialog turns into a full day from
        ' now.
        Dim Debut As Date = Now.AddSeconds(-Now.Second).AddDays(1)
        Form.DateTimePicker1.Value = Today
        Form.Button1.PerformClick()
        Assert.Equal(Debut, TimeTempo, TimeSpan.FromSeconds(61))
    End Sub

    <Fact>
    Sub TempoEndsOnTheTickAfterItsTime()
        FreshStart()
        WirelessTimeActif = True
        Dim Main As FrmMain = Ouvre()
        TimeTempoActif = True
        ' A time already one second past makes the very next tick end the tempo.
        TimeTempo = Now.AddSeconds(-1)
        ' The phone is on as the tempo left it. The empty plan then switches it off, which shows
        ' as LINEEQUIPSTATE_MINIMUM.
        EventEnCours.Phone = 1
        Dim Console As String = Sortie(Sub() Tick(Main))
        Assert.False(TimeTempoActif)
        Assert.Equal(0, EventEnCours.Phone)
        Assert.Contains("LINEEQUIPSTATE_MINIMUM", Console)
        Main.Dispose()
    End Sub

    <Fact>
    Sub CancelTempoAppliesThePlanAgain()
        FreshStart()
        WirelessTimeActif = True
        TimeTempoActif = True
        EventEnCours.Phone = 1
        Dim Form As FrmConfig = Dialogue()
        ' Cancelling applies the plan again (phone off), clears the run-at-time request because
        ' the empty plan has no later change, and closes the dialog.
        Dim Console As String = Sortie(Sub() Form.ButtonAnnuleTempo.PerformClick())
        Assert.False(TimeTempoActif)
        Assert.Equal(0, EventEnCours.Phone)
        Assert.Contains("LINEEQUIPSTATE_MINIMUM", Console)
        Assert.Contains("WirelessTimeDo.exe cleared", Console)
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Sub ChoosingAProfileSavesTheWeekAndLoadsTheOther()
        FreshStart()
        NumProfile = 2
        ' Profile 2's week gets Wi-Fi on at 6 h on day 1 (Monday, as in DayOfWeek) and is saved.
        EventHeure(6, 1).Wifi = 1
        SaveTiming()
        NumProfile = 0
        LoadTiming()
        ' Profile 0's week gets an unsaved Bluetooth change in memory.
        EventHeure(6, 1).BT = 2
        Dim Form As FrmConfig = Dialogue()
        ' Checking the third radio button selects profile 2.
        Dim Console As String = Sortie(Sub() Form.RadioButton3.Checked = True)
        Assert.Equal(2, NumProfile)
        ' The cleared button does not switch the profile too.
        Assert.Single(Text.RegularExpressions.Regex.Matches(Console, "cleared"))
        Assert.Equal(1, EventHeure(6, 1).Wifi)
        Assert.Equal(0, EventHeure(6, 1).BT)
        ' Reading profile 0 back from the file finds the Bluetooth value, so the switch saved the
        ' edited week before loading the other.
        NumProfile = 0
        LoadTiming()
        Assert.Equal(2, EventHeure(6, 1).BT)
        Form.Dispose()
    End Sub

    <Fact>
    Sub ProfileNamesAreSavedAndAnEmptiedOneIsKept()
        FreshStart()
        Dim Main As FrmMain = Ouvre()
        QuandOuvert(Of FrmConfig)(Sub(f)
                                      ' The handler empties the first name, renames the second and
                                      ' closes the dialog.
                                      f.TextBox1.Text = ""
                                      f.TextBox2.Text = "Bureau"
                                      f.Close()
                                  End Sub)
        Tape(Main, 10, 10)
        ' An emptied name keeps its previous value instead of being stored blank.
        Assert.Equal("Profile 1", NomProfile(0))
        Assert.Equal("Bureau", NomProfile(1))
        ReloadConfig()
        ' Names are saved under zero-based keys, so the second profile is NomProfile1.
        Assert.Equal("Bureau", LoadConfig("", "NomProfile1"))
        Main.Dispose()
    End Sub

    <Fact>
    Sub EnglishChangesTheCaptionTheDayNamesAndTheMessages()
        FreshStart()
        Dim Main As FrmMain = Ouvre()
        Dim Form As FrmConfig = Dialogue()
        Form.RadioButtonEnglish.Checked = True
        Assert.Equal("Cancel Tempo", Form.ButtonAnnuleTempo.Text)
        Assert.Equal(1, LangueEnCours)
        ' With English selected, the day image comes from ImDayUs. One pixel is enough to tell the
        ' strips apart.
        ImageJour(2)
        Assert.Equal(ImDayUs.GetPixel(0, 0), ImJour.GetPixel(0, 0))
        Assert.Contains("No New Event", Message(Main))
        Form.RadioButtonFrench.Checked = True
        Assert.Equal("Annule Tempo", Form.ButtonAnnuleTempo.Text)
        Assert.Equal(0, LangueEnCours)
        Form.Dispose()
        Main.Dispose()
    End Sub
End Class
