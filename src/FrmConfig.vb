' Lets the user pick the language and one of six profiles, rename the profiles, and set a
' temporary override of the Phone, BT, Wifi and Sonnerie states, all kept in shared module-level
' state. Load copies the current event into EventsTempo and then sets Charge, after which radio
' clicks switch the language or profile. ReDraw paints the four state icons straight onto the form
' and stores each icon's position in EventsTempo, and MouseUp hit-tests clicks against those
' positions to cycle a state. Button1 applies EventsTempo and schedules WirelessTimeDo.exe, while
' ButtonAnnuleTempo drops the override and reapplies the agenda.
Imports CeRunApp

Public Class FrmConfig


    Private NumProfilePre As Integer
    Dim Charge As Boolean
    Dim EventsTempo As StrucEventHeure
    ''' <summary>
    ''' Created once when the form is built, so ReDraw draws on the form surface itself rather than
    ''' on the Graphics passed to Paint.
    ''' </summary>
    Private GFXConfig As Drawing.Graphics = Me.CreateGraphics()
    ''' <summary>
    ''' Holds the default DateTime and is passed to the first RunAppAtTime call in Button1_Click.
    ''' </summary>
    Private TimeVide As DateTime = Nothing

    Private Sub FrmConfig_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' An empty box keeps the stored name, so closing the form can rename a profile but never
        ' blank one.
        If TextBox1.Text <> "" Then NomProfile(0) = TextBox1.Text
        If TextBox2.Text <> "" Then NomProfile(1) = TextBox2.Text
        If TextBox3.Text <> "" Then NomProfile(2) = TextBox3.Text
        If TextBox4.Text <> "" Then NomProfile(3) = TextBox4.Text
        If TextBox5.Text <> "" Then NomProfile(4) = TextBox5.Text
        If TextBox6.Text <> "" Then NomProfile(5) = TextBox6.Text
    End Sub

    Private Sub FrmConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Langue
        Select Case LangueEnCours
            ' A language value other than 0 or 1 leaves both buttons unchecked, and the same holds
            ' for profile values outside 0 to 5 below.
            Case 0
                RadioButtonFrench.Checked = True
            Case 1
                RadioButtonEnglish.Checked = True
        End Select
        'Num Profile
        Select Case NumProfile
            Case 0
                RadioButton1.Checked = True
            Case 1
                RadioButton2.Checked = True
            Case 2
                RadioButton3.Checked = True
            Case 3
                RadioButton4.Checked = True
            Case 4
                RadioButton5.Checked = True
            Case 5
                RadioButton6.Checked = True
        End Select
        TextBox1.Text = NomProfile(0)
        TextBox2.Text = NomProfile(1)
        TextBox3.Text = NomProfile(2)
        TextBox4.Text = NomProfile(3)
        TextBox5.Text = NomProfile(4)
        TextBox6.Text = NomProfile(5)


        ' The override is edited on this working copy and is only written back to EventEnCours
        ' when Button1 is clicked.
        EventsTempo = EventEnCours

        ' Set last, so any CheckedChanged events raised by the assignments above, including the
        ' language buttons, do nothing.
        Charge = True

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Curseur(True)

        EventsTempo.LaTime = DateTimePicker1.Value

        'Programme le WirelessTimeDo
        Dim TimeNext As DateTime
        TimeNext = Now
        ' Only whole seconds are removed, so milliseconds remain. For example, at 14:37:25 with
        ' the picker on 01:30, this gives 14:37:00, then 15:07:00 after the minutes and 16:07:00
        ' after the hours.
        TimeNext = TimeNext.AddSeconds(-TimeNext.Second)
        TimeNext = TimeNext.AddMinutes(EventsTempo.LaTime.Minute)
        TimeNext = TimeNext.AddHours(EventsTempo.LaTime.Hour)
        If TimeNext < Now Then
            ' This applies only when the result is earlier than Now. With the picker on 00:00, the
            ' seconds removal alone puts it there, which moves it to the next day.
            TimeNext = TimeNext.AddDays(1)
        End If

        TimeTempoActif = True
        TimeTempo = TimeNext
        ProchainEvent = TimeNext

        'Active Agendas
        ActivePhone(EventsTempo.Phone)
        ' Lets pending messages, such as repaints and the cursor, be handled between each state
        ' change.
        Application.DoEvents()

        ActiveBT(EventsTempo.BT)
        Application.DoEvents()

        ActiveWifi(EventsTempo.Wifi)
        Application.DoEvents()

        ActiveSon(EventsTempo.Sonnerie)
        Application.DoEvents()

        ' Done after the four Active calls, so EventEnCours only changes once the states have been
        ' applied.
        EventEnCours = EventsTempo

        Dim Resultat As Boolean

        'Supprimer programation précédente
        Resultat = Notify.RunAppAtTime(AppPath & "\WirelessTimeDo.exe", TimeVide)

        'Programer WirelessTimeDo
        Resultat = Notify.RunAppAtTime(AppPath & "\WirelessTimeDo.exe", TimeNext)

        Curseur(False)

        Me.Close()

    End Sub

    Private Sub ButtonAnnuleTempo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAnnuleTempo.Click
        ' Cleared before ReDraw and the agenda calls so they no longer treat the override as
        ' active.
        TimeTempoActif = False
        ReDraw()

        Curseur(True)

        'Active Agendas
        ActiveEvents()

        ' Prochain Event
        NextEvents()

        Curseur(False)

        Me.Close()

    End Sub

    Private Sub FrmConfig_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        ' The bounds are strict, so a click exactly on an icon's edge is ignored. The positions
        ' come from the last ReDraw, so this relies on Paint having run first.
        If (e.X > EventsTempo.PhoneX And e.X < EventsTempo.PhoneX + ImPhone32.Width) AndAlso (e.Y > EventsTempo.PhoneY And e.Y < EventsTempo.PhoneY + ImPhone32.Height) Then
            If CompatiblePhone Then
                ' Phone toggles between 0 and 1. When it is not compatible the value stays put,
                ' but the icon is still redrawn.
                EventsTempo.Phone += 1
                If EventsTempo.Phone > 1 Then EventsTempo.Phone = 0
            End If
            ReDraw()
        End If

        If (e.X > EventsTempo.BTX And e.X < EventsTempo.BTX + ImBT32.Width) AndAlso (e.Y > EventsTempo.BTY And e.Y < EventsTempo.BTY + ImBT32.Height) Then
            If CompatibleBT Then
                ' BT cycles through 0, 1 and 2, matching the three images drawn in ReDraw.
                EventsTempo.BT += 1
                If EventsTempo.BT > 2 Then EventsTempo.BT = 0
            End If
            ReDraw()
        End If

        If (e.X > EventsTempo.WifiX And e.X < EventsTempo.WifiX + ImWiFi32.Width) AndAlso (e.Y > EventsTempo.WifiY And e.Y < EventsTempo.WifiY + ImWiFi32.Height) Then
            If CompatibleWiFi Then
                EventsTempo.Wifi += 1
                If EventsTempo.Wifi > 1 Then EventsTempo.Wifi = 0
            End If
            ReDraw()
        End If

        If (e.X > EventsTempo.SonnerieX And e.X < EventsTempo.SonnerieX + ImSound32.Width) AndAlso (e.Y > EventsTempo.SonnerieY And e.Y < EventsTempo.SonnerieY + ImSound32.Height) Then
            ' Sonnerie has no compatibility check and cycles 0 to 2 to 3 and back to 0: from 0 it
            ' steps to 1 and jumps to 2, and from 3 it steps to 4 and wraps to 0. A click
            ' therefore never produces 1, which ReDraw has no image for.
            EventsTempo.Sonnerie += 1
            If EventsTempo.Sonnerie = 1 Then EventsTempo.Sonnerie = 2
            If EventsTempo.Sonnerie > 3 Then EventsTempo.Sonnerie = 0
            ReDraw()
        End If

    End Sub

    Private Sub FrmConfig_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ReDraw()

    End Sub

    Private Sub ReDraw()

        Dim MonX, MonY As Integer
        Dim Espace As Integer

        ' Icons are laid out left to right from (5, 5) with a 5-pixel gap. Each one's drawn
        ' position is written back into EventsTempo for MouseUp to use.
        MonX = 5 : MonY = 5

        Espace = 5

        Select Case EventsTempo.Phone
            Case 0
                GFXConfig.DrawImage(ImPhone32Off, MonX, MonY)
            Case 1
                GFXConfig.DrawImage(ImPhone32, MonX, MonY)
        End Select
        ' The ImOff overlay is drawn on top of the state image to mark the feature as not
        ' compatible.
        If Not CompatiblePhone Then DrawImageT(GFXConfig, ImOff, MonX, MonY, 1)
        EventsTempo.PhoneX = MonX
        EventsTempo.PhoneY = MonY

        MonX = MonX + ImPhone32.Width + Espace

        Select Case EventsTempo.BT
            Case 0
                GFXConfig.DrawImage(ImBT32Off, MonX, MonY)
            Case 1
                GFXConfig.DrawImage(ImBT32, MonX, MonY)
            Case 2
                GFXConfig.DrawImage(ImBT32Dec, MonX, MonY)
        End Select
        If Not CompatibleBT Then DrawImageT(GFXConfig, ImOff, MonX, MonY, 1)
        EventsTempo.BTX = MonX
        EventsTempo.BTY = MonY

        MonX = MonX + ImBT32.Width + Espace

        Select Case EventsTempo.Wifi
            Case 0
                GFXConfig.DrawImage(ImWiFi32Off, MonX, MonY)
            Case 1
                GFXConfig.DrawImage(ImWiFi32, MonX, MonY)
        End Select
        EventsTempo.WifiX = MonX : EventsTempo.WifiY = MonY
        If Not CompatibleWiFi Then DrawImageT(GFXConfig, ImOff, MonX, MonY, 1)

        MonX = MonX + ImPhone32.Width + Espace

        Select Case EventsTempo.Sonnerie
            Case 0
                GFXConfig.DrawImage(ImSound32, MonX, MonY)
            Case 2
                GFXConfig.DrawImage(ImSound32Vib, MonX, MonY)
            Case 3
                GFXConfig.DrawImage(ImSound32Off, MonX, MonY)
        End Select
        EventsTempo.SonnerieX = MonX : EventsTempo.SonnerieY = MonY

        MonX = MonX + ImBT32.Width + Espace

        ' Centres the picker vertically on the icon row. For example, with a 32-pixel icon and a
        ' 22-pixel picker, Top is 5 + 16 - 11 = 10.
        MonY = CInt(Espace + (ImBT32.Height / 2 - DateTimePicker1.Height / 2))

        DateTimePicker1.Left = MonX
        DateTimePicker1.Top = MonY

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Charge is false while Load sets the initial selection, so only a user click switches the
        ' profile, and only on the button it checks, not on the one it clears.
        If Charge AndAlso RadioButton1.Checked Then
            ChangeProfile(0)
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If Charge AndAlso RadioButton2.Checked Then
            ChangeProfile(1)
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If Charge AndAlso RadioButton3.Checked Then
            ChangeProfile(2)
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If Charge AndAlso RadioButton4.Checked Then
            ChangeProfile(3)
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        If Charge AndAlso RadioButton5.Checked Then
            ChangeProfile(4)
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If Charge AndAlso RadioButton6.Checked Then
            ChangeProfile(5)
        End If
    End Sub

    Private Sub ChangeProfile(ByVal index As Integer)
        ' Saves before NumProfile changes, so the current timings are stored under the old profile
        ' index and not the new one.
        SaveTiming()

        NumProfile = index

        LoadTiming()

        'Active Agendas
        ActiveEvents()

        ' Prochain Event
        NextEvents()

        RefreshTableauHeure = True
    End Sub

    Private Sub RadioButtonFrench_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonFrench.CheckedChanged
        If Charge AndAlso RadioButtonFrench.Checked Then
            ' Only this button's caption is switched here; the other controls keep their text
            ' until something else updates them.
            ButtonAnnuleTempo.Text = "Annule Tempo"
            LangueEnCours = 0
        End If
    End Sub

    Private Sub RadioButtonEnglish_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonEnglish.CheckedChanged
        If Charge AndAlso RadioButtonEnglish.Checked Then
            ButtonAnnuleTempo.Text = "Cancel Tempo"
            LangueEnCours = 1
        End If
    End Sub
End Class
