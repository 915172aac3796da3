' Applies the per-hour wireless schedule to the device and arranges the next wake-up. ActiveEvents
' reads the EventHeure slot for the current hour and weekday. It drives the phone radio,
' Bluetooth, Wi-Fi and ringer through the Active* helpers and records the applied values in the
' private Events* fields. NextEvents then walks forward from that recorded slot to the first hour
' whose settings differ, asks the notification API to launch WirelessTimeDo.exe at that time and
' logs the outcome, so it must run after ActiveEvents. Device calls swallow their exceptions.
Imports CeRunApp

Module ModGestionEvents
    ''' <summary>
    ''' These fields hold the values last applied by ActiveEvents, with the day and hour they came
    ''' from; NextEvents starts its search from that day and hour and compares each slot against
    ''' these values.
    ''' </summary>
    Private EventsPhone As Integer
    Private EventsBT As Integer
    Private EventsWifi As Integer
    Private EventsSound As Integer
    Private EventsDay As Integer
    Private EventsHour As Integer
    Public HandleNotif As Integer = 0

    ''' <summary>
    ''' Set to the time handed to RunAppAtTime on a successful schedule; it keeps the default Date
    ''' when scheduling fails, when no change is found, or when the scheduler is off.
    ''' </summary>
    Public ProchainEvent As Date
    ''' <summary>
    ''' A value of 0 puts the radio in its minimum state; any other value restores full power. TAPI
    ''' is opened and shut on every call, even when the state change fails, and exceptions are
    ''' swallowed.
    ''' </summary>
    Public Sub ActivePhone(ByVal Valeur As Integer)
        Try
            If CompatiblePhone Then
                InitFlightMode()
                Try
                    ActivateFlightMode(Valeur = 0)
                Finally
                    CloseFlightMode()
                End Try
                Application.DoEvents()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub ActiveBT(ByVal Valeur As Integer)
        Try
            If CompatibleBT Then
                BthSetMode(Valeur)
            End If
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub ActiveSon(ByVal valeur As Integer)
        Try
            ' The integer is cast straight to SoundType, so 0 rings, 1 uses a file, 2 vibrates and
            ' 3 silences; the value is not range-checked.
            RingerVibrate(CType(valeur, SoundType))
            Application.DoEvents()
        Catch ex As Exception
        End Try

    End Sub
    Public Sub ActiveWifi(ByVal Valeur As Integer)
        Try
            If CompatibleWiFi Then
                ' Only 0 and 1 act; any other value leaves Wi-Fi as it is.
                Select Case Valeur
                    Case 0
                        wifi_power_off()
                    Case 1
                        wifi_power_on()
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ActiveEvents()
        If WirelessTimeActif Then
            ' The current day and hour are stored so that NextEvents begins its search from this
            ' slot.
            EventsDay = Now.DayOfWeek
            EventsHour = Now.Hour
            ActivePhone(EventHeure(Now.Hour, Now.DayOfWeek).Phone)
            Application.DoEvents()
            EventsPhone = EventHeure(Now.Hour, Now.DayOfWeek).Phone
            ActiveBT(EventHeure(Now.Hour, Now.DayOfWeek).BT)
            Application.DoEvents()
            EventsBT = EventHeure(Now.Hour, Now.DayOfWeek).BT
            ActiveWifi(EventHeure(Now.Hour, Now.DayOfWeek).Wifi)
            Application.DoEvents()
            EventsWifi = EventHeure(Now.Hour, Now.DayOfWeek).Wifi
            ActiveSon(EventHeure(Now.Hour, Now.DayOfWeek).Sonnerie)
            Application.DoEvents()
            EventsSound = EventHeure(Now.Hour, Now.DayOfWeek).Sonnerie
            EventEnCours = EventHeure(Now.Hour, Now.DayOfWeek)
        End If

    End Sub
    Public Function NextEvents() As Integer
        Dim TimeSuivi As DateTime = Nothing
        ProchainEvent = Nothing
        Dim RetourB As Boolean
        If WirelessTimeActif Then
            Dim SearchDay As Integer = EventsDay
            Dim SearchHeure As Integer = EventsHour
            Dim SearchDayNew As Integer = SearchDay
            Dim SearchHeureNew As Integer = SearchHeure
            Dim GoodEventBusy As Boolean
            Dim EventToDay As Integer
            ' The loop steps one hour at a time, wrapping hour 23 to 0 of the next day and day 6
            ' back to 0, for example from Saturday 23 (day 6) to Sunday 0 (day 0).
            Do
                SearchHeureNew += 1
                If SearchHeureNew > 23 Then
                    SearchHeureNew = 0
                    SearchDayNew += 1
                    If SearchDayNew > 6 Then
                        SearchDayNew = 0
                    End If
                End If
                EventToDay += 1
                ' EventToDay counts the steps. After 168 steps (one week) the search has come back
                ' to the starting slot, whose settings equal the applied ones, so no change
                ' exists: the launch is set with the default Date and logged as cancelled.
                If EventToDay > 7 * 24 Then
                    NextEvents = -1
                    RetourB = Notify.RunAppAtTime(AppPath & "\WirelessTimeDo.exe", TimeSuivi)
                    ProchainEvent = TimeSuivi
                    AddFichierTexte(AppPath & "\LogEvents.txt", Now.ToShortDateString & " " & Now.ToShortTimeString & ":Annulation Events" & RetourLigne)
                    Exit Do
                End If
                ' A slot counts as an event when any one of its four settings differs from what
                ' was last applied.
                GoodEventBusy = (EventHeure(SearchHeureNew, SearchDayNew).Phone <> EventsPhone) Or (EventHeure(SearchHeureNew, SearchDayNew).BT <> EventsBT) Or (EventHeure(SearchHeureNew, SearchDayNew).Wifi <> EventsWifi) Or (EventHeure(SearchHeureNew, SearchDayNew).Sonnerie <> EventsSound)

                If GoodEventBusy Then
                    Dim NextTime As DateTime = Nothing
                    Dim DateToDay As DateTime = Nothing
                    ' The run time is today's midnight plus the found hour, moved to tomorrow when
                    ' already past; only the hour is used. Example: at 14:30 a found hour of 9
                    ' gives 09:00 today, which is past, so tomorrow 09:00; hour 16 gives 16:00
                    ' today.
                    DateToDay = Now
                    DateToDay = DateToDay.AddSeconds(-DateToDay.Second)
                    DateToDay = DateToDay.AddMinutes(-DateToDay.Minute)
                    DateToDay = DateToDay.AddHours(-DateToDay.Hour)
                    DateToDay = DateToDay.AddHours(SearchHeureNew)
                    If DateToDay < Now Then
                        DateToDay = DateToDay.AddDays(1)
                    End If

                    RetourB = Notify.RunAppAtTime(AppPath & "\WirelessTimeDo.exe", NextTime)
                    RetourB = Notify.RunAppAtTime(AppPath & "\WirelessTimeDo.exe", DateToDay)
                    AddFichierTexte(AppPath & "\LogEvents.txt", Now.ToShortDateString & " " & Now.ToShortTimeString & ":Prog pour :" & DateToDay.ToShortDateString & " " & DateToDay.ToShortTimeString & RetourLigne)

                    ' Only RetourB from the second call is tested; a failure leaves ProchainEvent
                    ' at its default and shows a message, and the hour is returned either way.
                    If RetourB Then
                        ProchainEvent = DateToDay
                    Else
                        MsgBox("Problème pour la prochaine prog")
                    End If
                    Return SearchHeureNew
                End If
            Loop
        Else
            ' With the scheduler switched off, the launch is set with the default Date, the state
            ' is logged and -1 is returned.
            RetourB = Notify.RunAppAtTime(AppPath & "\WirelessTimeDo.exe", TimeSuivi)
            ProchainEvent = TimeSuivi
            AddFichierTexte(AppPath & "\LogEvents.txt", Now.ToShortDateString & " " & Now.ToShortTimeString & ":Inactif Events" & RetourLigne)
            Return -1
        End If

    End Function
End Module
