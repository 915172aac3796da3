Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program keeps its state in modules and in files beside the exe: each test starts afresh.
''' </summary>
Friend Module Fixture
    Sub FreshStart()
        For Each f As String In {"Config.XML", "ConfigS.XML", "LogEvents.txt"}
            File.Delete(Path.Combine(AppPath, f))
        Next
        ReloadConfig()
    End Sub

    ''' <summary>Makes the next settings call read Config.XML again.</summary>
    Sub ReloadConfig()
        GetType(ModDataConfig).GetField("ConfigChargee", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
    End Sub
End Module
