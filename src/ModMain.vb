''' <summary>
''' Holds the program-wide settings and the weekly schedule shared by the other modules: the
''' application folder, language, profile names and on/off flags, plus EventHeure, a table of
''' StrucEventHeure slots indexed by hour, then day.
''' </summary>
Module ModMain
    ''' <summary>
    ''' Folder of the running executable, used to build the paths of WirelessTimeDo.exe and
    ''' LogEvents.txt.
    ''' </summary>
    Public AppPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    Public Version As String = "WirelessTime V 2.0.0"

    Public RetourLigne As String = Chr(10) & Chr(13)

    Public JourEnCours As Integer = 7
    Public LangueEnCours As Integer = 0
    Public WirelessTimeActif As Boolean = False
    Public NumProfile As Integer = 0
    Public RefreshTableauHeure As Boolean = True
    Public TimeTempo As Date = Nothing
    Public TimeTempoActif As Boolean = False
    Public NomProfile() As String = New String() {"Profile 1", "Profile 2", "Profile 3", "Profile 4", "Profile 5", "Profile 6"}

    ''' <summary>
    ''' VB bounds are inclusive, giving 24 hours by 8 day columns; the shown code indexes days with
    ''' DayOfWeek, 0 to 6.
    ''' </summary>
    Public EventHeure(23, 7) As StrucEventHeure
    Public EventEnCours As StrucEventHeure
    Public Structure StrucEventHeure
        Public Heure As Integer
        Public LaTime As Date
        Public Sonnerie As Integer
        Public Phone As Integer
        Public BT As Integer
        Public Wifi As Integer
        Public SonnerieX As Integer
        Public SonnerieY As Integer
        Public PhoneX As Integer
        Public PhoneY As Integer
        Public BTX As Integer
        Public BTY As Integer
        Public WifiX As Integer
        Public WifiY As Integer
    End Structure

End Module
