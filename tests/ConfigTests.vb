''' <summary>
''' Checks that settings and the weekly plans survive being written to Config.XML and read back.
''' After each write the test calls ReloadConfig, so the next LoadConfig or LoadTiming reads the
''' file again and the assertions show what reached disk. LoadConfig takes the default value first
''' and the key second. A key that is missing keeps the first default it was asked with. LoadTiming
''' and SaveTiming work on the week of the current NumProfile, so one profile's hours do not leak
''' into another's.
''' </summary>
Public Class ConfigTests
    <Fact>
    Sub SettingsRoundTripThroughConfigXml()
        FreshStart()
        Dim Jour As New Date(2026, 3, 4, 5, 6, 7)
        SaveConfig("Bureau", "UnTexte")
        SaveConfig(True, "UnBooleen")
        SaveConfig(42, "UnEntier")
        SaveConfig(Jour, "UneDate")
        SauveConfig()
        ReloadConfig()
        Assert.Equal("Bureau", LoadConfig("", "UnTexte"))
        Assert.Equal(True, LoadConfig(False, "UnBooleen"))
        Assert.Equal(42, LoadConfig(0, "UnEntier"))
        Assert.Equal(Jour, CDate(LoadConfig(Date.MinValue, "UneDate")))
        ' A missing key stores the value it was asked with.
        Assert.Equal(7, LoadConfig(7, "Absente"))
        Assert.Equal(7, LoadConfig(9, "Absente"))
    End Sub

    <Fact>
    Sub WeekRoundTripUnderTheProfileKey()
        FreshStart()
        NumProfile = 2
        LoadTiming()
        EventHeure(5, 1).Phone = 1
        EventHeure(23, 6).BT = 2
        EventHeure(0, 7).Wifi = 1
        EventHeure(12, 3).Sonnerie = 3
        SaveTiming()
        ReloadConfig()
        EventHeure(5, 1).Phone = 0
        EventHeure(23, 6).BT = 0
        LoadTiming()
        Assert.Equal(1, EventHeure(5, 1).Phone)
        Assert.Equal(2, EventHeure(23, 6).BT)
        Assert.Equal(1, EventHeure(0, 7).Wifi)
        Assert.Equal(3, EventHeure(12, 3).Sonnerie)
        Assert.Equal(0, EventHeure(12, 3).Phone)
        NumProfile = 0
        LoadTiming()
        Assert.Equal(0, EventHeure(5, 1).Phone)
    End Sub
End Class
