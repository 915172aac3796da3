Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program keeps its state in modules and in files beside the exe: each test starts afresh.
''' </summary>
Friend Module Fixture
    Const Prive As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    Private Guet As EventHandler

    Sub FreshStart()
        ' What a failed test left open would catch the next test's dialogs.
        RemoveHandler Application.Idle, Guet
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        For Each f As String In {"Config.XML", "ConfigS.XML", "LogEvents.txt"}
            File.Delete(Path.Combine(AppPath, f))
        Next
        ReloadConfig()
        WirelessTimeActif = False
        TimeTempoActif = False
        TimeTempo = Nothing
        NumProfile = 0
        LangueEnCours = 0
        EventEnCours = Nothing
        NomProfile = New String() {"Profile 1", "Profile 2", "Profile 3", "Profile 4", "Profile 5", "Profile 6"}
        LoadTiming()
        TestCompatibleWireless()
    End Sub

    ''' <summary>Makes the next settings call read Config.XML again.</summary>
    Sub ReloadConfig()
        Champ(GetType(ModDataConfig), "ConfigChargee", False)
    End Sub

    ''' <summary>A private field of a form, or of a module when Objet is its Type.</summary>
    Function Champ(ByVal Objet As Object, ByVal Nom As String) As Object
        If TypeOf Objet Is Type Then Return DirectCast(Objet, Type).GetField(Nom, Prive).GetValue(Nothing)
        Return Objet.GetType().GetField(Nom, Prive).GetValue(Objet)
    End Function

    Sub Champ(ByVal Objet As Object, ByVal Nom As String, ByVal Valeur As Object)
        If TypeOf Objet Is Type Then
            DirectCast(Objet, Type).GetField(Nom, Prive).SetValue(Nothing, Valeur)
        Else
            Objet.GetType().GetField(Nom, Prive).SetValue(Objet, Valeur)
        End If
    End Sub

    ''' <summary>Raises a control's event as Windows Forms does, through its On... method.</summary>
    Sub Declenche(ByVal Objet As Object, ByVal Methode As String, ByVal e As EventArgs)
        Dim Type As Type = Objet.GetType()
        Do Until Type.GetMethod(Methode, Prive, Nothing, {e.GetType()}, Nothing) IsNot Nothing
            Type = Type.BaseType
        Loop
        Type.GetMethod(Methode, Prive, Nothing, {e.GetType()}, Nothing).Invoke(Objet, {e})
    End Sub

    Sub Tape(ByVal Form As Form, ByVal X As Integer, ByVal Y As Integer)
        Declenche(Form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
        Declenche(Form, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
    End Sub

    ''' <summary>
    ''' Drags the grid so that the icon whose corner stands at (X, Y) in the grid image shows on
    ''' screen, then taps it.
    ''' </summary>
    Sub TapeIcone(ByVal Form As FrmMain, ByVal X As Integer, ByVal Y As Integer)
        Dim Haut As Integer = Champ(Form, "HautPage")
        Declenche(Form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Declenche(Form, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 0, ImTableauHeure.Height - Y + 200 - Haut - Champ(Form, "PosY"), 0))
        Tape(Form, X + 2, Y + 2 - (ImTableauHeure.Height - Champ(Form, "PosY")) + Haut)
    End Sub

    Sub Tick(ByVal Form As FrmMain)
        Declenche(Form.Timer1, "OnTick", EventArgs.Empty)
    End Sub

    ''' <summary>Returns what the action wrote to the console: the stand-ins' calls.</summary>
    Function Sortie(ByVal Action As Action) As String
        Dim Avant As TextWriter = Console.Out
        Dim Texte As New StringWriter
        Console.SetOut(Texte)
        Try
            Action()
        Finally
            Console.SetOut(Avant)
        End Try
        Return Texte.ToString()
    End Function

    ''' <summary>Runs the action on the first dialog of that type that opens.</summary>
    Sub QuandOuvert(Of T As Form)(ByVal Action As Action(Of T))
        Guet = Sub()
                   For Each f As Form In Application.OpenForms
                       If TypeOf f Is T AndAlso f.Modal AndAlso f.Visible Then
                           RemoveHandler Application.Idle, Guet
                           Action(DirectCast(f, T))
                           Exit For
                       End If
                   Next
               End Sub
        AddHandler Application.Idle, Guet
    End Sub

    ''' <summary>Taps the clock and returns the text of the message box it shows.</summary>
    Function Message(ByVal Form As FrmMain) As String
        Dim Texte As String = Nothing
        QuandOuvert(Of Form)(Sub(f)
                                 Texte = Champ(f, "msgbox_text")
                                 f.Close()
                             End Sub)
        Tape(Form, 120, 20)
        Return Texte
    End Function

    Function Ouvre() As FrmMain
        Dim Form As New FrmMain
        Form.Show()
        ' Takes the quit message that a previous test's close left queued, before a dialog opens.
        Application.DoEvents()
        ' The tests raise the ticks themselves.
        Form.Timer1.Stop()
        Form.Refresh()
        Return Form
    End Function

    Function Journal() As String
        Return LitFichierTexte(Path.Combine(AppPath, "LogEvents.txt"))
    End Function

    ''' <summary>The start of the next hour, when a change planned for that hour falls.</summary>
    Function HeureSuivante() As Date
        Return Today.AddHours(Now.Hour + 1)
    End Function
End Module
