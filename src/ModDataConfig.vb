''' <summary>
''' Stores named settings as text in a single-table DataSet, saved under AppPath as an XML data file
''' plus a separate XML schema file. Each entry point loads lazily on first use through the
''' ConfigChargee flag. LoadConfig returns the stored value converted to the type of the default it
''' is given, or records that default when nothing is stored. SaveConfig and the lookups only change
''' the in-memory table, so SauveConfig must be called to write anything to disk.
''' </summary>
Module ModDataConfig
    ''' <summary>
    ''' Holds one table named FileSTR with string columns Nom and Value, one row per setting.
    ''' </summary>
    Dim LesData As Data.DataSet

    Const FileSTR As String = "Config"
    Const ExtConf As String = ".XML"

    Dim ConfigChargee As Boolean

    Private Sub ChargerConfig()
        ' The flag is set before anything else because SauveConfig, called at the end of the
        ' rebuild branch, checks it and would otherwise call ChargerConfig again.
        ConfigChargee = True
        Dim dest As String = AppPath & "\Config" & ExtConf

        LesData = New Data.DataSet(FileSTR)
        ' Both files must exist; if either is missing, the table is rebuilt empty and both files
        ' are rewritten, so a data file without its schema is replaced by an empty one.
        If IO.File.Exists(dest) = True And IO.File.Exists(AppPath & "\ConfigS" & ExtConf) = True Then
            ' The schema is read first so that ReadXml fills the typed Nom and Value columns.
            LesData.ReadXmlSchema(AppPath & "\ConfigS" & ExtConf)
            LesData.ReadXml(dest)
        Else
            'Creation du fichier s'il n'existe pas
            LesData.Tables.Add(FileSTR)
            With LesData.Tables(FileSTR)
                .Columns.Add("Nom", GetType(System.String))
                .Columns.Add("Value", GetType(System.String))
            End With
            LesData.WriteXmlSchema(AppPath & "\ConfigS" & ExtConf)
            SauveConfig()
        End If
    End Sub

    Public Sub SauveConfig()
        If ConfigChargee = False Then ChargerConfig()
        Dim dest As String = AppPath & "\Config" & ExtConf
        LesData.WriteXml(dest)
    End Sub
    Private Sub ModifConfig(ByVal Nom As String, ByVal Value As String)
        If ConfigChargee = False Then ChargerConfig()
        Dim Rw() As Data.DataRow
        Dim Filtre As String
        Dim SerialEnCours As Data.DataTable

        Filtre = "Nom = " & "'" & Nom & "'"
        SerialEnCours = LesData.Tables(FileSTR)
        Rw = SerialEnCours.Select(Filtre, "")
        ' An empty match array has an upper bound of -1; when several rows share a name, only the
        ' first is changed.
        If Rw.GetUpperBound(0) > -1 Then
            Rw(0).Item("Nom") = Nom
            Rw(0).Item("Value") = Value
        Else
            AjouterConfig(Nom, Value)
        End If
    End Sub
    Private Sub AjouterConfig(ByVal Nom As String, ByVal Value As String)
        If ConfigChargee = False Then ChargerConfig()
        Dim RwNew As Data.DataRow
        RwNew = LesData.Tables(FileSTR).NewRow
        RwNew.Item("Nom") = Nom
        RwNew.Item("Value") = Value
        LesData.Tables(FileSTR).Rows.Add(RwNew)
    End Sub
    Private Function RetrouveConfig(ByVal Nom As String) As String
        If ConfigChargee = False Then ChargerConfig()
        Dim Rw() As Data.DataRow
        Dim Filtre As String
        Dim SerialEnCours As Data.DataTable
        ' An empty string means "not found"; LoadConfig treats a setting stored as an empty string
        ' the same way.
        RetrouveConfig = ""
        Filtre = "Nom = " & "'" & Nom & "'"
        SerialEnCours = LesData.Tables(FileSTR)
        Rw = SerialEnCours.Select(Filtre, "")
        If Rw.GetUpperBound(0) > -1 Then
            RetrouveConfig = Rw(0).Item("Value")
        End If
    End Function

    Public Function LoadConfig(ByVal Variable As Object, ByVal Nom As String) As Object
        ' Dispatches on the full type name of the default; any other type is returned unchanged
        ' and nothing is stored.
        Select Case Variable.GetType().ToString()
            Case "System.String"
                ' A stored value wins; otherwise the default is added to the table, to be written
                ' by the next SauveConfig.
                If RetrouveConfig(Nom) <> "" Then
                    Variable = RetrouveConfig(Nom)
                Else
                    ModifConfig(Nom, CType(Variable, String))
                End If
            Case "System.DateTime"
                If RetrouveConfig(Nom) <> "" Then
                    ' The stored text is returned as a String here; conversion back to a date is
                    ' left to the caller's assignment.
                    Variable = RetrouveConfig(Nom)
                Else
                    ModifConfig(Nom, CType(Variable, String))
                End If
            Case "System.Boolean"
                If RetrouveConfig(Nom) <> "" Then
                    ' Only the exact text "True", as written by Boolean.ToString, reads back as
                    ' true; anything else gives false.
                    Variable = (RetrouveConfig(Nom) = "True")
                Else
                    ModifConfig(Nom, Variable.ToString())
                End If
            Case "System.Double"
                If RetrouveConfig(Nom) <> "" Then
                    ' CDbl parses with the current culture, the same one ToString used when
                    ' writing the value.
                    Variable = CDbl(RetrouveConfig(Nom))
                Else
                    ModifConfig(Nom, Variable.ToString())
                End If
            Case "System.Int16"
                If RetrouveConfig(Nom) <> "" Then
                    Variable = CInt(RetrouveConfig(Nom))
                Else
                    ModifConfig(Nom, Variable.ToString())
                End If
            Case "System.Int32"
                If RetrouveConfig(Nom) <> "" Then
                    Variable = CInt(RetrouveConfig(Nom))
                Else
                    ModifConfig(Nom, Variable.ToString())
                End If
            Case "System.Int64"
                If RetrouveConfig(Nom) <> "" Then
                    Variable = CLng(RetrouveConfig(Nom))
                Else
                    ModifConfig(Nom, Variable.ToString())
                End If
        End Select

        Return Variable
    End Function
    Public Sub SaveConfig(ByVal Variable As Object, ByVal Nom As String)
        ' ToString gives the text kept for any type, and the change stays in memory until
        ' SauveConfig runs.
        ModifConfig(Nom, Variable.ToString())
    End Sub

End Module
