' Shows a vertically scrollable grid of hourly settings for one day, draws it below a top band
' with a clock, a day header, arrows and status icons, and lets the user change those settings by
' tapping. ReDraw rebuilds the grid image through ImageTableauHeure whenever the shared
' RefreshTableauHeure flag is set, then draws a slice of it chosen by PosY. Input handlers change
' shared state such as JourEnCours, EventHeure and WirelessTimeActif, set that flag and call
' ReDraw; edits then run ActiveEvents and NextEvents and are saved. Timer1 repaints the clock on
' each tick and, on an hour change or when TimeTempo has passed, redraws and reapplies events.
' Charge stays false until Load has finished, and most handlers do nothing before then.
Imports CeRunApp.clsRunApp

Public Class FrmMain

#Region "ùùùùù WINDOWS GEN CODE ùùùùù"

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        'Ajoutez tout code d'initialisation après l'appel InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs the message loop on the default FrmMain instance from My.Forms, so the application ends
    ''' when that form closes.
    ''' </summary>
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(My.Forms.FrmMain)
    End Sub

#End Region

    ''' <summary>
    ''' Created once when the form is built, and used for all drawing, including from the timer and
    ''' mouse handlers; Paint's own e.Graphics is never used.
    ''' </summary>
    Dim GFXMain As Graphics = Me.CreateGraphics

    ''' <summary>
    ''' Set last in Load; ReDraw, Resize, Timer1 and the drag handlers return early while it is
    ''' false.
    ''' </summary>
    Dim Charge As Boolean
    Dim PosX As Integer
    ''' <summary>
    ''' Direction of a pending day-change slide: 1 for next day, -1 for previous day, 0 for none;
    ''' ReDraw plays the slide and sets it back to 0.
    ''' </summary>
    Dim AnimXEnCours As Integer
    ''' <summary>
    ''' Copy of the outgoing day's grid, drawn next to the new one during a slide and disposed at
    ''' its end.
    ''' </summary>
    Dim ImAnimTableauPre As Bitmap
    ''' <summary>
    ''' Scroll position measured from the bottom of the grid image: the visible slice starts at
    ''' ImTableauHeure.Height - PosY, so a larger PosY shows earlier rows; 0 means not yet placed.
    ''' </summary>
    Dim PosY As Integer
    ''' <summary>
    ''' Pointer Y minus PosY at MouseDown, so dragging moves the grid by exactly the distance the
    ''' pointer moves.
    ''' </summary>
    Dim PosYPre As Integer
    Dim CountMove As Integer
    ''' <summary>
    ''' Number of MouseMove events after which a gesture counts as a drag and not as a tap on a
    ''' cell.
    ''' </summary>
    Dim SensTouch As Integer = 3
    ''' <summary>
    ''' Height of the top band above the grid, set in Load; the grid is drawn from this Y down to
    ''' the bottom of the working area.
    ''' </summary>
    Dim HautPage As Integer

    Dim DrawBrush As New SolidBrush(Color.White)
    ''' <summary>
    ''' Hour seen on the previous check; Timer1 reapplies events when Now.Hour differs from it.
    ''' </summary>
    Dim HeurePre As Integer

    ''' <summary>
    ''' Blink phase of the dot drawn by Timer1 while TimeTempoActif is true.
    ''' </summary>
    Dim Clignotant As Boolean = False

    ''' <summary>
    ''' HautPage is read from Im0 after InitProg has run, and Charge is set last so no handler draws
    ''' before these values exist.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitProg()
        HautPage = Im0.Height + 45
        HeurePre = Now.Hour
        Charge = True
    End Sub
    Private Sub FrmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Removing the handler first means a second Closing event does not run EndProg again.
        RemoveHandler MyBase.Closing, AddressOf FrmMain_Closing
        EndProg()
    End Sub
    Private Sub FrmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Drawing goes through GFXMain, so a paint request just repeats the whole ReDraw.
        ReDraw()
    End Sub

    Private Sub ReDraw()
        If Charge = False Then Exit Sub

        Dim PosEcart As Integer
        Dim TailleVisible As Integer
        Dim TailleTotale As Integer
        Dim NbLigne As Integer

        ' When a slide is pending, the old grid is cloned before the rebuild so the outgoing day
        ' can still be drawn beside the new one.
        If ImTableauHeure Is Nothing Or RefreshTableauHeure = True Then
            If AnimXEnCours <> 0 And ImTableauHeure Is Nothing = False Then
                ImAnimTableauPre = ImTableauHeure.Clone
            End If
            ImageTableauHeure()
            RefreshTableauHeure = False
        End If
        ' First placement centres on the current hour. With a 1000 px grid and 280 px visible,
        ' NbLigne = 720/24 = 30 px per hour and PosEcart = 280/30, rounded to 9; at 10 o'clock
        ' PosY = 1000 - 30*(10+4.5) = 565, so the slice starts at row 435.
        If PosY = 0 Then
            TailleTotale = ImTableauHeure.Height
            TailleVisible = Screen.PrimaryScreen.WorkingArea.Height - HautPage
            NbLigne = (TailleTotale - TailleVisible) / 24
            PosEcart = TailleVisible / NbLigne
            PosY = TailleTotale - (NbLigne * (Now.Hour + PosEcart / 2))
        End If

        ' Clamps the view to the grid: PosY = Height shows the top, and PosY = visible height
        ' shows the bottom.
        If PosY > ImTableauHeure.Height Then PosY = ImTableauHeure.Height
        If PosY < Screen.PrimaryScreen.WorkingArea.Height - HautPage Then PosY = Screen.PrimaryScreen.WorkingArea.Height - HautPage

        ' PosX starts one screen width away on the side given by AnimXEnCours. The new grid is
        ' drawn at PosX and the old one a width further out, so both move together. Each pass
        ' subtracts AnimXEnCours times the HiResTimer reading scaled by 1200, until PosX crosses
        ' zero.
        If AnimXEnCours <> 0 Then
            HiResTimer.Start()
            HiResTimer.Reset()
            PosX = AnimXEnCours * Screen.PrimaryScreen.WorkingArea.Width
            Select Case AnimXEnCours
                Case 1
                    While PosX > 0
                        GFXMain.DrawImage(CoupeImage(ImTableauHeure, 0, ImTableauHeure.Height - PosY, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height - HautPage), PosX, HautPage)
                        If Not ImAnimTableauPre Is Nothing Then GFXMain.DrawImage(CoupeImage(ImAnimTableauPre, 0, ImTableauHeure.Height - PosY, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height - HautPage), PosX - Screen.PrimaryScreen.WorkingArea.Width, HautPage)
                        Dim TimePass As Double = HiResTimer.GetElapsedTime()
                        PosX = PosX - AnimXEnCours * (TimePass * 1200)
                    End While
                Case -1
                    While PosX < 0
                        GFXMain.DrawImage(CoupeImage(ImTableauHeure, 0, ImTableauHeure.Height - PosY, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height - HautPage), PosX, HautPage)
                        If ImAnimTableauPre Is Nothing = False Then GFXMain.DrawImage(CoupeImage(ImAnimTableauPre, 0, ImTableauHeure.Height - PosY, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height - HautPage), PosX + Screen.PrimaryScreen.WorkingArea.Width, HautPage)
                        Dim TimePass As Double = HiResTimer.GetElapsedTime()
                        PosX = PosX - AnimXEnCours * (TimePass * 1200)
                    End While
            End Select

            ' The loop stops past zero, so one final frame at exactly 0 sets the grid back in line
            ' before the old image is disposed.
            PosX = 0
            GFXMain.DrawImage(CoupeImage(ImTableauHeure, 0, ImTableauHeure.Height - PosY, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height - HautPage), PosX, HautPage)
            If Not ImAnimTableauPre Is Nothing Then ImAnimTableauPre.Dispose()
            AnimXEnCours = 0
        Else
            GFXMain.DrawImage(CoupeImage(ImTableauHeure, 0, ImTableauHeure.Height - PosY, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height - HautPage), 0, HautPage)
        End If

        ' Day header centred just below Im0, between the two arrows drawn next.
        ImageJour(JourEnCours)
        GFXMain.DrawImage(ImJour, CInt(Screen.PrimaryScreen.WorkingArea.Width / 2 - ImJour.Width / 2), Im0.Height + 10)

        ' Profile name centred 3 px above the top of the grid; the font and brush are created and
        ' disposed on every redraw.
        Dim FontTheme As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        Dim BrushTheme As New SolidBrush(Color.Black)
        Dim TailleTheme As SizeF = GFXMain.MeasureString(NomProfile(NumProfile), FontTheme)
        GFXMain.DrawString(NomProfile(NumProfile), FontTheme, BrushTheme, Screen.PrimaryScreen.WorkingArea.Width / 2 - TailleTheme.Width / 2, HautPage - (TailleTheme.Height + 3))
        FontTheme.Dispose() : BrushTheme.Dispose()

        GFXMain.DrawImage(ImArrowL, 5, Im0.Height + 10)
        GFXMain.DrawImage(ImArrowR, Screen.PrimaryScreen.WorkingArea.Width - (ImArrowR.Width + 5), Im0.Height + 10)

        ' Top-right button showing whether WirelessTime is on; MouseUp uses the same rectangle for
        ' its toggle.
        If WirelessTimeActif = True Then
            GFXMain.DrawImage(ImAWirelessTimeOn, Screen.PrimaryScreen.WorkingArea.Width - (ImAWirelessTimeOn.Width + 5), 5)
        Else
            GFXMain.DrawImage(ImAWirelessTimeOff, Screen.PrimaryScreen.WorkingArea.Width - (ImAWirelessTimeOn.Width + 5), 5)
        End If

        ' Clears the top-left square. The status icons below fill it as a 2x2 layout, offset by
        ' half of ImBT32Off's size: phone top-left, Bluetooth top-right, WiFi bottom-left, ringer
        ' bottom-right.
        Dim DrawBrushWhite As New SolidBrush(Color.White)
        GFXMain.FillRectangle(DrawBrushWhite, 5, 5, ImPhone32.Width, ImPhone32.Height)
        DrawBrushWhite.Dispose()

        If WirelessTimeActif = True Then
            If CompatiblePhone = True Then
                ' State codes drawn here: Phone 0/1, BT 0/1/2, Wifi 0/1, Sonnerie 0/2/3; any other
                ' value leaves its quarter blank.
                Select Case EventEnCours.Phone
                    Case 0
                        DrawImageT(GFXMain, ImPhone32Off, 5, 5, 2.0)
                    Case 1
                        DrawImageT(GFXMain, ImPhone32, 5, 5, 2.0)
                End Select
            End If

            If CompatibleBT = True Then
                Select Case EventEnCours.BT
                    Case 0
                        DrawImageT(GFXMain, ImBT32Off, 5 + (ImBT32Off.Width / 2), 5, 2.0)
                    Case 1
                        DrawImageT(GFXMain, ImBT32, 5 + (ImBT32Off.Width / 2), 5, 2.0)
                    Case 2
                        DrawImageT(GFXMain, ImBT32Dec, 5 + (ImBT32Off.Width / 2), 5, 2.0)
                End Select
            End If

            If CompatibleWiFi = True Then
                Select Case EventEnCours.Wifi
                    Case 0
                        DrawImageT(GFXMain, ImWiFi32Off, 5, 5 + (ImBT32Off.Height / 2), 2.0)
                    Case 1
                        DrawImageT(GFXMain, ImWiFi32, 5, 5 + (ImBT32Off.Height / 2), 2.0)
                End Select
            End If

            Select Case EventEnCours.Sonnerie
                Case 0
                    DrawImageT(GFXMain, ImSound32, 5 + (ImBT32Off.Width / 2), 5 + (ImBT32Off.Height / 2), 2.0)
                Case 2
                    DrawImageT(GFXMain, ImSound32Vib, 5 + (ImBT32Off.Width / 2), 5 + (ImBT32Off.Height / 2), 2.0)
                Case 3
                    DrawImageT(GFXMain, ImSound32Off, 5 + (ImBT32Off.Width / 2), 5 + (ImBT32Off.Height / 2), 2.0)
            End Select

        Else
            ' While WirelessTime is off, the configuration image takes the place of the status
            ' square.
            GFXMain.DrawImage(ImConfig, 5, 5)
        End If

    End Sub
    Private Sub FrmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Charge = False Then Exit Sub
        ' Only marks the grid for a rebuild; the next ReDraw regenerates it for the new size.
        RefreshTableauHeure = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Charge = False Then Exit Sub
        ' Locals that hide the form's PosX and PosY fields, so the blink drawing leaves the scroll
        ' position unchanged.
        Dim PosX As Integer
        Dim PosY As Integer

        ' Builds the clock text as HH:mm:ss with two-digit fields, for example 09:05:07.
        Dim TimeAff(4) As String
        TimeAff(0) = Format(Now.Hour, "00")
        TimeAff(1) = ":"
        TimeAff(2) = Format(Now.Minute, "00")
        TimeAff(3) = ":"
        TimeAff(4) = Format(Now.Second, "00")
        ImageHeure(String.Concat(TimeAff))
        GFXMain.DrawImage(ImHeure, CInt(Screen.PrimaryScreen.WorkingArea.Width / 2 - ImHeure.Width / 2), 5)

        ' Also runs one tick after TimeTempoActif turns false if the dot is showing; that tick
        ' sets Clignotant to false and erases the dot, so it is not left on screen.
        If TimeTempoActif = True Or Clignotant = True Then

            Clignotant = Not Clignotant

            ' The blink dot sits just to the right of the status square.
            PosX = 5 + ImPhone32.Width
            PosY = 5
            Select Case Clignotant
                Case False
                    DrawBrush.Color = Color.White
                    GFXMain.FillRectangle(DrawBrush, PosX, PosY, ImPoint.Width, ImPoint.Height)
                Case True
                    GFXMain.DrawImage(ImPoint, PosX, PosY)
            End Select
        End If

        ' On an hour change or when the tempo time has passed, the tempo is cleared, the screen
        ' redrawn, and the current events applied before the next one is scheduled, with
        ' Curseur(True) and Curseur(False) around the work.
        If HeurePre <> Now.Hour Or (TimeTempoActif = True And TimeTempo < Now) Then
            HeurePre = Now.Hour
            TimeTempoActif = False

            ReDraw()
            Curseur(True)
            ActiveEvents()
            NextEvents()
            Curseur(False)
        End If
    End Sub

    Private Sub FrmMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If Charge = True Then
            ' Keeps the pointer-to-scroll offset and starts a new drag count.
            PosYPre = e.Y - PosY
            CountMove = 0
        End If
    End Sub
    Private Sub FrmMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If Charge = True Then
            PosY = e.Y - PosYPre
            CountMove = CountMove + 1
            ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' Hit tests run in order: left arrow, right arrow, WirelessTime toggle, clock, configuration
    ''' square, then grid cells. All but the clock end the handler when they match.
    ''' </summary>
    Private Sub FrmMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        If e.X > 5 And e.X < 5 + ImArrowL.Width Then
            If e.Y > Im0.Height + 10 And e.Y < Im0.Height + 10 + ImArrowL.Height Then
                JourEnCours = JourEnCours - 1
                ' The mouse arrows cycle through 0 to 7; page 7 is the one whose edits are copied
                ' to days 0 to 6. The keyboard arrows only cycle 0 to 6.
                If JourEnCours < 0 Then JourEnCours = 7
                RefreshTableauHeure = True
                AnimXEnCours = -1
                ReDraw()
                Exit Sub
            End If
        End If

        If e.X > Screen.PrimaryScreen.WorkingArea.Width - (ImArrowR.Width + 5) And e.X < Screen.PrimaryScreen.WorkingArea.Width - (ImArrowR.Width + 5) + ImArrowL.Width Then
            If e.Y > Im0.Height + 10 And e.Y < Im0.Height + 10 + ImArrowL.Height Then
                JourEnCours = JourEnCours + 1
                If JourEnCours > 7 Then JourEnCours = 0
                RefreshTableauHeure = True
                AnimXEnCours = 1
                ReDraw()
                Exit Sub
            End If
        End If

        If e.X > Screen.PrimaryScreen.WorkingArea.Width - (ImAWirelessTimeOn.Width + 5) And e.X < Screen.PrimaryScreen.WorkingArea.Width - 5 Then
            If e.Y > 5 And e.Y < 5 + ImAWirelessTimeOn.Height Then
                ' Toggling rebuilds the grid, reapplies and reschedules events, then saves all
                ' settings.
                WirelessTimeActif = Not WirelessTimeActif
                RefreshTableauHeure = True
                ReDraw()
                Curseur(True)
                ActiveEvents()
                NextEvents()
                Curseur(False)
                SauveToutesVariables()
                Exit Sub
            End If
        End If

        If e.Y > 5 And e.Y < ImHeure.Height + 5 Then
            If e.X > Screen.PrimaryScreen.WorkingArea.Width / 2 - ImHeure.Width / 2 And e.X < Screen.PrimaryScreen.WorkingArea.Width / 2 - ImHeure.Width / 2 + ImHeure.Width Then
                ' A Nothing ProchainEvent means no event is scheduled. LangueEnCours 0 selects
                ' French and 1 English; any other value shows no message.
                If ProchainEvent = Nothing Then
                    Select Case LangueEnCours
                        Case 0
                            MsgBox(Version & RetourLigne & "www.mobile-tools.example" & RetourLigne & RetourLigne & "Pas d'événement programmé" & RetourLigne & "WirelessTime Inactif", MsgBoxStyle.Information)
                        Case 1
                            MsgBox(Version & RetourLigne & "www.mobile-tools.example" & RetourLigne & RetourLigne & "No New Event" & RetourLigne & "WirelessTime Disabled", MsgBoxStyle.Information)
                    End Select
                Else
                    Select Case LangueEnCours
                        Case 0
                            MsgBox(Version & RetourLigne & "www.mobile-tools.example" & RetourLigne & RetourLigne & "Prochain Evénement:" & RetourLigne & ProchainEvent.ToLongTimeString & RetourLigne & ProchainEvent.ToLongDateString, MsgBoxStyle.Information)
                        Case 1
                            MsgBox(Version & RetourLigne & "www.mobile-tools.example" & RetourLigne & RetourLigne & "Next Event:" & RetourLigne & ProchainEvent.ToLongTimeString & RetourLigne & ProchainEvent.ToLongDateString, MsgBoxStyle.Information)
                    End Select
                End If
            End If
        End If

        ' Configuration square at top left, the same size as the WirelessTime button.
        If e.X > 5 And e.X < ImAWirelessTimeOn.Width + 5 Then
            If e.Y > 5 And e.Y < 5 + ImAWirelessTimeOn.Height Then
                Config()
                Exit Sub
            End If
        End If

        ' A drag of SensTouch moves or more, or a tap on the top band, never edits a cell.
        If CountMove >= SensTouch Or e.Y < HautPage Then Exit Sub
        Dim PosX As Integer = e.X
        ' Converts the tap to grid-image coordinates: slice top plus offset below the band. With a
        ' 1000 px grid, Me.PosY 565 and a tap 50 px below HautPage, PosY = 435 + 50 = 485.
        Dim PosY As Integer = (ImTableauHeure.Height - Me.PosY) + (e.Y - HautPage)
        Dim i As Integer

        ' Checks all 24 hours of the current page against each phone cell, using a square hit box
        ' ImPhone32.Width wide. Phone goes 0 to 1 and back to 0. DayOfWeek counts Sunday as 0, so
        ' ActiveEvents only runs when the edited cell is the current hour of today or of page 7.
        ' NextEvents and SaveTiming run after every edit.
        For i = 0 To 23
            If PosX > EventHeure(i, JourEnCours).PhoneX And PosX < EventHeure(i, JourEnCours).PhoneX + ImPhone32.Width Then
                If PosY > EventHeure(i, JourEnCours).PhoneY And PosY < EventHeure(i, JourEnCours).PhoneY + ImPhone32.Width Then
                    If CompatiblePhone = True Then
                        EventHeure(i, JourEnCours).Phone = EventHeure(i, JourEnCours).Phone + 1
                        If EventHeure(i, JourEnCours).Phone > 1 Then EventHeure(i, JourEnCours).Phone = 0
                        If JourEnCours = 7 Then
                            Dim b As Integer
                            For b = 0 To 6
                                EventHeure(i, b).Phone = EventHeure(i, JourEnCours).Phone
                            Next
                        End If
                        RefreshTableauHeure = True
                        ReDraw()
                        If (JourEnCours = Now.DayOfWeek Or JourEnCours = 7) And i = Now.Hour Then
                            ActiveEvents()
                        End If
                        NextEvents()
                        SaveTiming()
                    End If
                End If
            End If
        Next

        ' Same pattern for Bluetooth, which cycles through three states: 0, 1, 2, then back to 0.
        For i = 0 To 23
            If PosX > EventHeure(i, JourEnCours).BTX And PosX < EventHeure(i, JourEnCours).BTX + ImPhone32.Width Then
                If PosY > EventHeure(i, JourEnCours).BTY And PosY < EventHeure(i, JourEnCours).BTY + ImPhone32.Width Then
                    If CompatibleBT = True Then
                        EventHeure(i, JourEnCours).BT = EventHeure(i, JourEnCours).BT + 1
                        If EventHeure(i, JourEnCours).BT > 2 Then EventHeure(i, JourEnCours).BT = 0
                        If JourEnCours = 7 Then
                            Dim b As Integer
                            For b = 0 To 6
                                EventHeure(i, b).BT = EventHeure(i, JourEnCours).BT
                            Next
                        End If
                        RefreshTableauHeure = True
                        ReDraw()
                        If (JourEnCours = Now.DayOfWeek Or JourEnCours = 7) And i = Now.Hour Then
                            ActiveEvents()
                        End If
                        NextEvents()
                        SaveTiming()
                    End If
                End If
            End If
        Next

        ' Same pattern for WiFi, which cycles 0 to 1 and back to 0.
        For i = 0 To 23
            If PosX > EventHeure(i, JourEnCours).WifiX And PosX < EventHeure(i, JourEnCours).WifiX + ImPhone32.Width Then
                If PosY > EventHeure(i, JourEnCours).WifiY And PosY < EventHeure(i, JourEnCours).WifiY + ImPhone32.Width Then
                    If CompatibleWiFi = True Then
                        EventHeure(i, JourEnCours).Wifi = EventHeure(i, JourEnCours).Wifi + 1
                        If EventHeure(i, JourEnCours).Wifi > 1 Then EventHeure(i, JourEnCours).Wifi = 0
                        If JourEnCours = 7 Then
                            Dim b As Integer
                            For b = 0 To 6
                                EventHeure(i, b).Wifi = EventHeure(i, JourEnCours).Wifi
                            Next
                        End If
                        RefreshTableauHeure = True
                        ReDraw()
                        If (JourEnCours = Now.DayOfWeek Or JourEnCours = 7) And i = Now.Hour Then
                            ActiveEvents()
                        End If
                        NextEvents()
                        SaveTiming()
                    End If
                End If
            End If
        Next

        ' The ringer has no compatibility check, and its cycle skips 1: 0 to 2 (via 1), 2 to 3, 3
        ' to 4 and then to 0.
        For i = 0 To 23
            If PosX > EventHeure(i, JourEnCours).SonnerieX And PosX < EventHeure(i, JourEnCours).SonnerieX + ImPhone32.Width Then
                If PosY > EventHeure(i, JourEnCours).SonnerieY And PosY < EventHeure(i, JourEnCours).SonnerieY + ImPhone32.Width Then
                    EventHeure(i, JourEnCours).Sonnerie = EventHeure(i, JourEnCours).Sonnerie + 1
                    If EventHeure(i, JourEnCours).Sonnerie = 1 Then EventHeure(i, JourEnCours).Sonnerie = 2
                    If EventHeure(i, JourEnCours).Sonnerie > 3 Then EventHeure(i, JourEnCours).Sonnerie = 0

                    If JourEnCours = 7 Then
                        Dim b As Integer
                        For b = 0 To 6
                            EventHeure(i, b).Sonnerie = EventHeure(i, JourEnCours).Sonnerie
                        Next
                    End If
                    RefreshTableauHeure = True
                    ReDraw()
                    If (JourEnCours = Now.DayOfWeek Or JourEnCours = 7) And i = Now.Hour Then
                        ActiveEvents()
                    End If
                    NextEvents()
                    SaveTiming()
                End If
            End If
        Next
    End Sub
    Private Sub FrmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Up Then
            ' Up adds two thirds of the phone icon height to PosY, moving the view toward earlier
            ' hours; for a 32 px icon that is 21 px once rounded. ReDraw clamps the result.
            PosY = PosY + (ImPhone32.Height / 1.5)
            ReDraw()
        End If
        If e.KeyCode = Keys.Down Then
            PosY = PosY - (ImPhone32.Height / 1.5)
            ReDraw()
        End If
        If e.KeyCode = Keys.Left Then
            JourEnCours = JourEnCours - 1
            ' The keyboard wraps within 0 to 6, so page 7 can only be reached with the on-screen
            ' arrows.
            If JourEnCours < 0 Then JourEnCours = 6
            RefreshTableauHeure = True
            AnimXEnCours = -1
            ReDraw()
        End If
        If e.KeyCode = Keys.Right Then
            JourEnCours = JourEnCours + 1
            If JourEnCours > 6 Then JourEnCours = 0
            RefreshTableauHeure = True
            AnimXEnCours = 1
            ReDraw()
        End If
        If e.KeyCode = Keys.Enter Then
        End If
    End Sub

    Private Sub Config()
        ' Shows the dialog modally, saves all settings once it returns, disposes it after the
        ' save, and redraws to reflect any changes.
        Dim MaForm As New FrmConfig

        MaForm.ShowDialog()
        SauveToutesVariables()
        MaForm.Dispose()
        ReDraw()
    End Sub
End Class
