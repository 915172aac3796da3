' Loads skin bitmaps into shared fields and composes them into the images the program displays:
' ImageHeure builds a digit strip for a time string, ImageTableauHeure lays out a 24-row table of
' hour strips and per-hour phone, Bluetooth, Wi-Fi and ringer icons for the day JourEnCours, and
' ImageJour crops one day label from a stacked strip. LoadImageFiles must run first, because the
' builders read Im0, ImH, the icon bitmaps and ImDayFr without checking for Nothing. Each composed
' image lives in a shared field that the next call disposes and replaces, so callers must draw it
' before rebuilding. ImageTableauHeure also writes every icon's drawn position into EventHeure.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Imaging

Module ModDessin
    Private TailleTexte As SizeF
    Private AssemblyEnCours As Assembly
    ''' <summary>
    ''' Backing bitmap handed out by CoupeImage; each call disposes the previous one before creating
    ''' a new one.
    ''' </summary>
    Private ImCoupeImage As Image
    ''' <summary>
    ''' Shared by every DrawImageT call, which resets its colour key each time before drawing.
    ''' </summary>
    Dim g_ImageAttribute As New Imaging.ImageAttributes
    ''' <summary>
    ''' Shared brush; the builders set its colour to white just before filling a background, so its
    ''' colour depends on the last builder that ran.
    ''' </summary>
    Private DrawBrush As New SolidBrush(Color.Black)
    Private LePen As New Pen(Color.Black)
    Private DrawFont As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)

    ''' <summary>
    ''' Digit glyphs 0-9 plus the separator ImH used by ImageHeure; each stays Nothing when its skin
    ''' file is absent.
    ''' </summary>
    Public Im0 As Bitmap = Nothing
    Public Im1 As Bitmap = Nothing
    Public Im2 As Bitmap = Nothing
    Public Im3 As Bitmap = Nothing
    Public Im4 As Bitmap = Nothing
    Public Im5 As Bitmap = Nothing
    Public Im6 As Bitmap = Nothing
    Public Im7 As Bitmap = Nothing
    Public Im8 As Bitmap = Nothing
    Public Im9 As Bitmap = Nothing
    Public ImH As Bitmap = Nothing

    Public ImBT32 As Bitmap = Nothing
    Public ImBT32Off As Bitmap = Nothing
    Public ImBT32Dec As Bitmap = Nothing
    Public ImPhone32 As Bitmap = Nothing
    Public ImPhone32Off As Bitmap = Nothing
    Public ImSound32 As Bitmap = Nothing
    Public ImSound32Off As Bitmap = Nothing
    Public ImSound32Vib As Bitmap = Nothing
    Public ImWiFi32 As Bitmap = Nothing
    Public ImWiFi32Off As Bitmap = Nothing
    Public ImDayFr As Bitmap = Nothing
    Public ImDayUs As Bitmap = Nothing
    Public ImArrowL As Bitmap = Nothing
    Public ImArrowR As Bitmap = Nothing
    Public ImAWirelessTimeOn As Bitmap = Nothing
    Public ImAWirelessTimeOff As Bitmap = Nothing
    Public ImPoint As Bitmap = Nothing
    Public ImConfig As Bitmap = Nothing

    ''' <summary>
    ''' ImOff is drawn over an icon when the matching Compatible flag is False; ImHeure,
    ''' ImTableauHeure and ImJour hold the latest output of their builders.
    ''' </summary>
    Public ImOff As Bitmap = Nothing
    Public ImHeure As Bitmap = Nothing

    Public ImTableauHeure As Bitmap = Nothing
    Public ImJour As Bitmap = Nothing

    ''' <summary>
    ''' Each skin file is loaded only when it exists under AppPath\Skins, so a missing file leaves
    ''' its field Nothing instead of raising here; the failure surfaces later when a builder reads
    ''' that field.
    ''' </summary>
    Public Sub LoadImageFiles()
        '************************************
        'Images predefinies par programme
        '************************************
        'Chiffres
        If File.Exists(AppPath & "\Skins\Im0.png") Then
            Im0 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im0.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im1.png") Then
            Im1 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im1.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im2.png") Then
            Im2 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im2.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im3.png") Then
            Im3 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im3.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im4.png") Then
            Im4 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im4.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im5.png") Then
            Im5 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im5.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im6.png") Then
            Im6 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im6.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im7.png") Then
            Im7 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im7.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im8.png") Then
            Im8 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im8.png"))
        End If
        If File.Exists(AppPath & "\Skins\Im9.png") Then
            Im9 = New Bitmap(File.OpenRead(AppPath & "\Skins\Im9.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImH.png") Then
            ImH = New Bitmap(File.OpenRead(AppPath & "\Skins\ImH.png"))
        End If
        'Icones
        If File.Exists(AppPath & "\Skins\ImBT32.png") Then
            ImBT32 = New Bitmap(File.OpenRead(AppPath & "\Skins\ImBT32.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImBT32Off.png") Then
            ImBT32Off = New Bitmap(File.OpenRead(AppPath & "\Skins\ImBT32Off.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImBT32Dec.png") Then
            ImBT32Dec = New Bitmap(File.OpenRead(AppPath & "\Skins\ImBT32Dec.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImPhone32.png") Then
            ImPhone32 = New Bitmap(File.OpenRead(AppPath & "\Skins\ImPhone32.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImPhone32Off.png") Then
            ImPhone32Off = New Bitmap(File.OpenRead(AppPath & "\Skins\ImPhone32Off.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImSound32.png") Then
            ImSound32 = New Bitmap(File.OpenRead(AppPath & "\Skins\ImSound32.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImSound32Off.png") Then
            ImSound32Off = New Bitmap(File.OpenRead(AppPath & "\Skins\ImSound32Off.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImSound32Vib.png") Then
            ImSound32Vib = New Bitmap(File.OpenRead(AppPath & "\Skins\ImSound32Vib.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImWifi32.png") Then
            ImWiFi32 = New Bitmap(File.OpenRead(AppPath & "\Skins\ImWifi32.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImWifi32Off.png") Then
            ImWiFi32Off = New Bitmap(File.OpenRead(AppPath & "\Skins\ImWifi32Off.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImDayFr.png") Then
            ImDayFr = New Bitmap(File.OpenRead(AppPath & "\Skins\ImDayFr.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImDayUs.png") Then
            ImDayUs = New Bitmap(File.OpenRead(AppPath & "\Skins\ImDayUs.png"))
        End If
        'fleches
        If File.Exists(AppPath & "\Skins\ImArrowL.png") Then
            ImArrowL = New Bitmap(File.OpenRead(AppPath & "\Skins\ImArrowL.png"))
        End If
        If File.Exists(AppPath & "\Skins\ImArrowR.png") Then
            ImArrowR = New Bitmap(File.OpenRead(AppPath & "\Skins\ImArrowR.png"))
        End If
        ' Bouton Config
        If File.Exists(AppPath & "\Skins\ImConfig.png") Then
            ImConfig = New Bitmap(File.OpenRead(AppPath & "\Skins\ImConfig.png"))
        End If
        'Image pour remplacer image de l'event non-active
        If File.Exists(AppPath & "\Skins\ImOff.png") Then
            ImOff = New Bitmap(File.OpenRead(AppPath & "\Skins\ImOff.png"))
        End If
        ' Unlike the skins, these three images come from embedded manifest resources and are not
        ' optional: a resource name that does not match returns a null stream and the Bitmap
        ' constructor throws.
        AssemblyEnCours = Assembly.GetExecutingAssembly()
        'icone de l'application
        ImAWirelessTimeOn = New Bitmap(AssemblyEnCours.GetManifestResourceStream("WirelessTime.ImWirelessTimeOn.png"))
        ImAWirelessTimeOff = New Bitmap(AssemblyEnCours.GetManifestResourceStream("WirelessTime.ImWirelessTimeOff.png"))
        'Chiffres
        ImPoint = New Bitmap(AssemblyEnCours.GetManifestResourceStream("WirelessTime.ImPoint.png"))


    End Sub
    ''' <summary>
    ''' Draws Image with its top-left corner at (PosX, PosY), shrunk by Diviseur; for example a
    ''' 33-pixel width with Diviseur 2 gives CInt(16.5) = 16, since CInt rounds halves to even.
    ''' Pixels exactly equal to Color.Transparent are keyed out. A Diviseur of 0 makes CInt throw
    ''' before the Try, while any exception inside DrawImage is swallowed and leaves the destination
    ''' unchanged.
    ''' </summary>
    Public Sub DrawImageT(ByVal Destination As Graphics, ByVal Image As Image, ByVal PosX As Integer, ByVal PosY As Integer, Optional ByVal Diviseur As Double = 1)
        g_ImageAttribute.SetColorKey(Color.Transparent, Color.Transparent)
        Dim Rect As New Rectangle
        Rect.X = PosX
        Rect.Y = PosY
        Rect.Width = CInt(Image.Width / Diviseur)
        Rect.Height = CInt(Image.Height / Diviseur)

        Try
            Destination.DrawImage(Image, Rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, g_ImageAttribute)
        Catch Ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Width assumes every digit is as wide as Im0: two digits, plus two more digits and one
    ''' separator once the string exceeds 2 characters, and again once it exceeds 5. So "12" gives 2
    ''' digits, "12:30" gives 4 digits plus one ImH, and "12:30:45" gives 6 digits plus two ImH.
    ''' </summary>
    Public Sub ImageHeure(ByVal Heure As String)
        Dim LargeurImage As Integer = Im0.Width * 2
        If Heure.Length > 2 Then
            LargeurImage = LargeurImage + 2 * Im0.Width + ImH.Width
        End If
        If Heure.Length > 5 Then
            LargeurImage = LargeurImage + 2 * Im0.Width + ImH.Width
        End If
        Dim HauteurImage As Integer = Im0.Height
        ' The old strip is disposed here, so any reference a caller kept from an earlier call
        ' becomes unusable.
        If ImHeure IsNot Nothing Then
            ImHeure.Dispose()
        End If
        ImHeure = New Bitmap(LargeurImage, HauteurImage)
        Dim ImGraph As System.Drawing.Graphics
        ImGraph = Graphics.FromImage(ImHeure)
        ' The background is painted opaque white, so the strip is not transparent where no glyph
        ' covers it.
        DrawBrush.Color = Color.White
        ImGraph.FillRectangle(DrawBrush, 0, 0, ImHeure.Width, ImHeure.Height)
        Dim PosX As Integer = 0
        ' Mid$ is 1-based; any character other than 0-9, such as ':', draws the ImH separator.
        For i As Integer = 1 To Heure.Length
            Select Case Mid$(Heure, i, 1)
                Case "0"
                    DrawImageT(ImGraph, Im0, PosX, 1, 1)
                    PosX = PosX + Im0.Width
                Case "1"
                    DrawImageT(ImGraph, Im1, PosX, 1, 1)
                    PosX = PosX + Im1.Width
                Case "2"
                    DrawImageT(ImGraph, Im2, PosX, 1, 1)
                    PosX = PosX + Im2.Width
                Case "3"
                    DrawImageT(ImGraph, Im3, PosX, 1, 1)
                    PosX = PosX + Im3.Width
                Case "4"
                    DrawImageT(ImGraph, Im4, PosX, 1, 1)
                    PosX = PosX + Im4.Width
                Case "5"
                    DrawImageT(ImGraph, Im5, PosX, 1, 1)
                    PosX = PosX + Im5.Width
                Case "6"
                    DrawImageT(ImGraph, Im6, PosX, 1, 1)
                    PosX = PosX + Im6.Width
                Case "7"
                    DrawImageT(ImGraph, Im7, PosX, 1, 1)
                    PosX = PosX + Im7.Width
                Case "8"
                    DrawImageT(ImGraph, Im8, PosX, 1, 1)
                    PosX = PosX + Im8.Width
                Case "9"
                    DrawImageT(ImGraph, Im9, PosX, 1, 1)
                    PosX = PosX + Im9.Width
                Case Else
                    DrawImageT(ImGraph, ImH, PosX, 1, 1)
                    PosX = PosX + ImH.Width
            End Select
        Next i
        ImGraph.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a table as wide as the primary screen's working area, with one row per hour 0-23 for
    ''' the day JourEnCours: the two-digit hour strip, then the phone, Bluetooth, Wi-Fi and ringer
    ''' icons.
    ''' </summary>
    Public Sub ImageTableauHeure()
        Dim LargeurEcran As Integer = Screen.PrimaryScreen.WorkingArea.Width
        ' Splits the width left after four icons and one two-digit hour into six equal gaps. For
        ' example, a width of 480 with 32-pixel icons and 20-pixel digits gives (480 - (128 + 40))
        ' / 6 = 52. Five of these gaps are used: one before the hour and one after each of the
        ' next four items.
        Dim Espace As Integer = CInt((Screen.PrimaryScreen.WorkingArea.Width - (4 * ImWiFi32.Width + 2 * Im0.Width)) / 6)
        ' Room for 24 rows of digit height plus a fixed 150-pixel allowance for the top margin and
        ' row gaps.
        Dim HauteurImage As Integer = 24 * Im0.Height + 150
        If ImTableauHeure IsNot Nothing Then
            ImTableauHeure.Dispose()
        End If
        ImTableauHeure = New Bitmap(LargeurEcran, HauteurImage)
        Dim ImGraph As System.Drawing.Graphics
        ImGraph = Graphics.FromImage(ImTableauHeure)
        DrawBrush.Color = Color.White
        ImGraph.FillRectangle(DrawBrush, 0, 0, LargeurEcran, HauteurImage)
        Dim PosY As Integer = 10
        Dim PosX As Integer = Espace
        For i As Integer = 0 To 23
            'Affichage de l'heure
            ImageHeure(Format$(i, "00"))
            ImGraph.DrawImage(ImHeure, PosX, PosY)
            PosX = PosX + ImHeure.Width + Espace
            'Affichage des wireless
            Select Case EventHeure(i, JourEnCours).Phone
                Case 0
                    ImGraph.DrawImage(ImPhone32Off, PosX, PosY)
                Case 1
                    ImGraph.DrawImage(ImPhone32, PosX, PosY)
            End Select
            If CompatiblePhone = False Then
                ' The overlay goes through DrawImageT, so keyed-out pixels in ImOff let the icon
                ' beneath show through.
                DrawImageT(ImGraph, ImOff, PosX, PosY)
            End If
            ' Records the top-left corner where the icon was drawn for this hour and day; the same
            ' is done for each icon in the row.
            EventHeure(i, JourEnCours).PhoneX = PosX
            EventHeure(i, JourEnCours).PhoneY = PosY

            PosX = PosX + ImPhone32.Width + Espace
            ' Bluetooth has a third state, 2, which draws ImBT32Dec.
            Select Case EventHeure(i, JourEnCours).BT
                Case 0
                    ImGraph.DrawImage(ImBT32Off, PosX, PosY)
                Case 1
                    ImGraph.DrawImage(ImBT32, PosX, PosY)
                Case 2
                    ImGraph.DrawImage(ImBT32Dec, PosX, PosY)
            End Select
            If CompatibleBT = False Then
                DrawImageT(ImGraph, ImOff, PosX, PosY)
            End If
            EventHeure(i, JourEnCours).BTX = PosX
            EventHeure(i, JourEnCours).BTY = PosY

            PosX = PosX + ImBT32.Width + Espace
            Select Case EventHeure(i, JourEnCours).Wifi
                Case 0
                    ImGraph.DrawImage(ImWiFi32Off, PosX, PosY)
                Case 1
                    ImGraph.DrawImage(ImWiFi32, PosX, PosY)
            End Select
            If CompatibleWiFi = False Then
                DrawImageT(ImGraph, ImOff, PosX, PosY)
            End If
            EventHeure(i, JourEnCours).WifiX = PosX
            EventHeure(i, JourEnCours).WifiY = PosY

            ' The step after the Wi-Fi icon uses ImPhone32's width, which assumes both icons are
            ' equally wide.
            PosX = PosX + ImPhone32.Width + Espace
            ' Ringer states 0, 2 and 3 map to the sound, vibrate and off icons; 1 draws nothing,
            ' and there is no ImOff overlay for this column.
            Select Case EventHeure(i, JourEnCours).Sonnerie
                Case 0
                    ImGraph.DrawImage(ImSound32, PosX, PosY)
                Case 2
                    ImGraph.DrawImage(ImSound32Vib, PosX, PosY)
                Case 3
                    ImGraph.DrawImage(ImSound32Off, PosX, PosY)
            End Select
            EventHeure(i, JourEnCours).SonnerieX = PosX
            EventHeure(i, JourEnCours).SonnerieY = PosY
            ' Each row steps down by the hour strip's height plus 6 pixels, and PosX returns to
            ' the first gap.
            PosY = PosY + ImHeure.Height + 6
            PosX = Espace
        Next i
        ImGraph.Dispose()
    End Sub
    ''' <summary>
    ''' Returns a shared bitmap that the next call disposes, so the caller must draw it before
    ''' calling again. It holds the Width by Height part of ImImage whose top-left corner is at
    ''' (Left, Top).
    ''' </summary>
    Public Function CoupeImage(ByVal ImImage As Image, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Image
        If ImCoupeImage IsNot Nothing Then
            ImCoupeImage.Dispose()
        End If
        ImCoupeImage = New Bitmap(Width, Height)
        Dim ImGraph As System.Drawing.Graphics
        ImGraph = Graphics.FromImage(ImCoupeImage)
        Dim Rect1 As New Rectangle
        Rect1.X = 0
        Rect1.Y = 0
        Rect1.Width = Width
        Rect1.Height = Height
        Dim Rect2 As New Rectangle
        Rect2.X = Left
        Rect2.Y = Top
        Rect2.Width = Width
        Rect2.Height = Height
        ' Any drawing error is shown in a message box, and the blank bitmap is still returned.
        Try
            ImGraph.DrawImage(ImImage, Rect1, Rect2, GraphicsUnit.Pixel)
        Catch Ex As Exception
            MsgBox(Ex.ToString)
        End Try
        ImGraph.Dispose()
        Return ImCoupeImage
    End Function
    ''' <summary>
    ''' ImDayFr and ImDayUs are treated as eight equal-height labels stacked vertically, and LeJour
    ''' selects the band. For example, a 200-pixel-tall strip gives 25-pixel bands, and LeJour 3
    ''' crops rows 75-99. Both size and band are measured on ImDayFr, even when ImDayUs is drawn.
    ''' </summary>
    Public Sub ImageJour(ByVal LeJour As Integer)
        Dim LargeurImage As Integer = ImDayFr.Width
        Dim HauteurImage As Integer = CInt(ImDayFr.Height / 8)
        If ImJour IsNot Nothing Then
            ImJour.Dispose()
        End If
        ImJour = New Bitmap(LargeurImage, HauteurImage)
        Dim ImGraph As System.Drawing.Graphics
        ImGraph = Graphics.FromImage(ImJour)
        ' A LangueEnCours other than 0 or 1 leaves ImJour as a blank bitmap of the computed size.
        Select Case LangueEnCours
            Case 0
                ' CoupeImage's shared result is drawn at once, before any further CoupeImage call
                ' can dispose it.
                ImGraph.DrawImage(CoupeImage(ImDayFr, 0, HauteurImage * LeJour, LargeurImage, HauteurImage), 0, 0)
            Case 1
                ImGraph.DrawImage(CoupeImage(ImDayUs, 0, HauteurImage * LeJour, LargeurImage, HauteurImage), 0, 0)
        End Select

        ImGraph.Dispose()

    End Sub
End Module
