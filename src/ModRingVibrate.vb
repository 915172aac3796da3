' Sets the ringer mode through the shell's SndSetSound call. RingerVibrate fills a SoundFileInfo
' with only the sound type. It applies it to every sound event with the system UI suppressed,
' leaving the path and display-name buffers empty.
Imports System.Runtime.InteropServices
Module ModRingVibrate
    Public Enum SoundEvent
        All = 0
        RingLine1 = 1
        RingLine2 = 2
        KnownCallerLine1 = 3
        RoamingLine1 = 4
        RingVoip = 5
    End Enum
    Public Enum SoundType
        [On] = 0
        File = 1
        Vibrate = 2
        None = 3
    End Enum

    ''' <summary>
    ''' SoundFileInfo is a class, so the marshaler hands native code a pointer to a copy laid out
    ''' from its fields.
    ''' </summary>
    <DllImport("aygshell.dll", _
               SetLastError:=True)> _
    Private Function SndSetSound(ByVal seSoundEvent As SoundEvent, _
                                 ByVal pSoundFileInfo As SoundFileInfo, _
                                 ByVal fSuppressUI As Boolean) As UInt32
    End Function

    Public Sub RingerVibrate(ByVal LeSoundType As SoundType)
        Dim soundInfo As New SoundFileInfo()
        soundInfo.sstType = LeSoundType
        ' The returned status is not examined, so a failed change goes unnoticed by callers.
        Dim Retour As UInt32 = SndSetSound(SoundEvent.All, soundInfo, True)
    End Sub
    Public Class SoundFileInfo
        ''' <summary>
        ''' Marshaled as a fixed inline buffer of 260 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Private szPathNameNative As String
        Public Property szPathName() As String
            Get
                ' Keeps the text up to the first NUL of the buffer, or all of it when there is none.
                Return Split(szPathNameNative, ChrW(0))(0)
            End Get
            Set(ByVal value As String)
                szPathNameNative = value
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Private szDisplayNameNative As String
        Public Property szDisplayName() As String
            Get
                Return Split(szDisplayNameNative, ChrW(0))(0)
            End Get
            Set(ByVal value As String)
                szDisplayNameNative = value
            End Set
        End Property

        Public sstType As SoundType
    End Class
End Module
