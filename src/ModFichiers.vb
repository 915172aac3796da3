' Whole-file text helpers: SauveFichierTexte creates or overwrites a file, AddFichierTexte appends
' to it, and LitFichierTexte reads it back, returning an empty string when the file does not
' exist.
Imports System.IO

Module ModFichiers
    Public Sub SauveFichierTexte(ByVal LeFichier As String, ByVal LeTexte As String)
        Dim LeFichierIni As StreamWriter
        LeFichierIni = File.CreateText(LeFichier)
        LeFichierIni.Write(LeTexte)
        LeFichierIni.Close()
    End Sub
    Public Sub AddFichierTexte(ByVal LeFichier As String, ByVal LeTexte As String)
        Dim LeFichierIni As StreamWriter
        LeFichierIni = File.AppendText(LeFichier)
        LeFichierIni.Write(LeTexte)
        LeFichierIni.Close()
    End Sub
    Public Function LitFichierTexte(ByVal LeFichier As String) As String
        Dim InitialeLigne As String
        Dim FichierTexte As String

        If File.Exists(LeFichier) Then
            FichierTexte = ""
            Dim LeFichierIni As StreamReader
            LeFichierIni = File.OpenText(LeFichier)
            InitialeLigne = LeFichierIni.ReadLine()
            ' The loop also appends the final Nothing read, so the result always ends with an
            ' extra CRLF. Lines "a" and "b" give "a", CRLF, "b", CRLF, CRLF, and an empty file
            ' gives a single CRLF.
            FichierTexte = FichierTexte & InitialeLigne & vbCrLf
            Do Until InitialeLigne Is Nothing
                InitialeLigne = LeFichierIni.ReadLine()
                FichierTexte = FichierTexte & InitialeLigne & vbCrLf
            Loop
            LeFichierIni.Close()
        Else
            Return ""
        End If
        Return FichierTexte
    End Function
End Module
