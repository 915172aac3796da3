''' <summary>
''' Drives the program's start and end. InitProg loads the saved variables and timings, tests which
''' radios are present and, unless a temporary timing is active, applies the current hour's settings
''' before scheduling the next change, an order NextEvents depends on. Curseur toggles the wait
''' cursor and pumps messages so the change shows at once.
''' </summary>
Module ModToolsOnlyWirelessTime
    Public Sub InitProg()
        ChargesToutesVariables()
        LoadTiming()
        TestCompatibleWireless()
        If TimeTempoActif = False Then
            ActiveEvents()
            NextEvents()
        End If
        LoadImageFiles()
    End Sub
    Public Sub EndProg()
        SauveToutesVariables()
        Application.Exit()
    End Sub
    Public Sub DoEvents()
        Try
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Curseur(ByVal Marche As Boolean)
        If Marche Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
        DoEvents()
    End Sub
End Module
