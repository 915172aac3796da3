' Puts the cellular radio into or out of its minimum power state through TAPI. InitFlightMode
' starts a TAPI session, opens the device named "Cellular Line" and sets CompatiblePhone by
' whether one was found. ActivateFlightMode then changes that line's equipment state, and
' CloseFlightMode releases the line and ends the session, so the three must run in that order, as
' ActivePhone does.
Imports OpenNETCF.Tapi

Module ModTapi
    Friend WithEvents TapiObj As Tapi
    Friend thisLine As Line

    Public Sub InitFlightMode()
        TapiObj = New Tapi
        TapiObj.Initialize()

        thisLine = FindCellularLine()

        If thisLine Is Nothing Then
            CompatiblePhone = False
        Else
            CompatiblePhone = True
        End If


    End Sub

    ''' <summary>
    ''' Returns Nothing when no device reports that name; a device whose capability query raises
    ''' TapiException is skipped and the scan continues.
    ''' </summary>
    Private Function FindCellularLine() As Line
        Dim line As Line = Nothing

        ' get the number of lines available
        Dim devs As Integer = TapiObj.NumDevices

        ' find the phone line
        For i As Integer = 0 To devs - 1
            Try
                Dim caps As LINEDEVCAPS = New LINEDEVCAPS(1024)
                caps.Store()
                Dim tapiver As Integer = TapiObj.NegotiateVersion(i)

                NativeTapi.lineGetDevCaps(TapiObj.hLineApp, i, tapiver, 0, caps.Data)
                caps.Load()

                If (caps.LineName = "Cellular Line") Then
                    line = TapiObj.CreateLine(i, LINEMEDIAMODE.LINEMEDIAMODE_INTERACTIVEVOICE, _
                      LINECALLPRIVILEGE.LINECALLPRIVILEGE_MONITOR Or _
                      LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER)
                    FindCellularLine = line
                    Exit For
                End If
            Catch ex As TapiException
            End Try
        Next
    End Function

    Public Sub CloseFlightMode()
        If Not thisLine Is Nothing Then
            thisLine.Dispose()
        End If

        TapiObj.Shutdown()
    End Sub

    Public Sub ActivateFlightMode(ByVal Active As Boolean)
        Dim State As Integer

        State = IIf(Active, LINEEQUIPSTATE.LINEEQUIPSTATE_MINIMUM, LINEEQUIPSTATE.LINEEQUIPSTATE_FULL)
        CellTSP.lineSetEquipmentState(thisLine.hLine, State)
        ' Returning to full power also registers the line on the network again.
        If State = LINEEQUIPSTATE.LINEEQUIPSTATE_FULL Then
            CellTSP.lineRegister(thisLine.hLine, 1, Nothing, 0)
        End If
    End Sub
End Module
