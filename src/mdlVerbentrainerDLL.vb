''' <summary>
''' Holds state shared across the program and helpers for the verb files kept in a Verben folder
''' beside the executable. The shared state is the settings, the icon, the translation strings and
''' one random generator. VerbenDateinUpdaten copies each .uvd file into a storage folder or merges
''' it into the copy already there, then records the newest source write time in Einstellungen.
''' Einstellungen must therefore be assigned before that call. StandardOrdner seeds a folder with
''' any Verben files it still lacks.
''' </summary>
Public Module mdlVerbentrainerDLL
    Public Einstellungen As clsEinstellungen
    Public VerbentrainerIcon As Icon = My.Resources.Verbentrainer
    Public DeutschÜbersetzung As String = My.Resources.German
    Public EnglishÜbersetzung As String = My.Resources.English
    Private ReadOnly VerbenPfad As String = System.IO.Path.Combine(Application.StartupPath, "Verben")
    ' One generator for every draw: generators made within the same tick repeat each other.
    Friend ReadOnly Zufall As New Random
    ''' <summary>
    ''' Speicherungspfad is joined to file names by plain concatenation, so it must end with a path
    ''' separator. Datum keeps the latest write time of the files copied or merged. A merge counts
    ''' only when NeueDateiHinzufügen returns True.
    ''' </summary>
    Public Sub VerbenDateinUpdaten(ByVal Speicherungspfad As String)
        Dim Datum As New Date(0), Verbdatei As Hauptverben.clsVerbenDatei
        If IO.Directory.Exists(VerbenPfad) Then
            For Each Quelldatei As String In IO.Directory.GetFiles(VerbenPfad, "*.uvd")
                If IO.File.Exists(Speicherungspfad & IO.Path.GetFileName(Quelldatei)) Then
                    Verbdatei = New Hauptverben.clsVerbenDatei(Speicherungspfad)
                    Verbdatei.Öffnen(IO.Path.GetFileNameWithoutExtension(Quelldatei))
                    If Verbdatei.NeueDateiHinzufügen(IO.Path.Combine(VerbenPfad, IO.Path.GetFileName(Quelldatei))) Then
                        Datum = New Date(Math.Max(IO.File.GetLastWriteTime(Quelldatei).Ticks, Datum.Ticks))
                    End If
                Else
                    IO.File.Copy(Quelldatei, Speicherungspfad & IO.Path.GetFileName(Quelldatei))
                    With IO.File.GetLastWriteTime(Quelldatei)
                        Datum = New Date(Math.Max(.Ticks, Datum.Ticks))
                    End With
                End If
            Next
        End If
        ' If Verben is missing or nothing was copied or merged, Datum stays at tick 0 and the
        ' settings are left unsaved.
        If Datum.Ticks > 0 Then
            Einstellungen.LetztesVerbendateiUpdate = Datum
            Einstellungen.Speichern()
        End If
    End Sub
    ''' <summary>
    ''' Collapses each run of spaces to one after trimming. Example: in "a   b", Position is 1 and
    ''' Leerzeichen counts to 3, so the text becomes "a " plus Substring(4), giving "a b".
    ''' </summary>
    Public Function NurEinLeer(ByVal Text As String) As String
        Dim Position As Integer
        Text = Text.Trim
        Position = Text.IndexOf(" "c)
        Do Until Position = -1
            Dim Leerzeichen As Integer = 1
            For i As Integer = Position + 1 To Text.Length
                If Text.Substring(i, 1) <> " " Then Exit For
                Leerzeichen += 1
            Next
            If Position + Leerzeichen + 1 > Text.Length Then
                Text = Text.Substring(0, Position + 1)
            Else
                Text = Text.Substring(0, Position + 1) & Text.Substring(Position + Leerzeichen)
            End If

            ' The search restarts after the kept space, so that space is not found again.
            Position = Text.IndexOf(" "c, Position + 1)
        Loop
        Return Text
    End Function
    ''' <summary>
    ''' CreateDirectory also succeeds if the folder already exists, and files already in Ordner are
    ''' never overwritten.
    ''' </summary>
    Public Sub StandardOrdner(ByVal Ordner As String)
        IO.Directory.CreateDirectory(Ordner)
        If IO.Directory.Exists(VerbenPfad) Then
            For Each s As String In IO.Directory.GetFiles(VerbenPfad)
                If IO.File.Exists(IO.Path.Combine(Ordner, IO.Path.GetFileName(s))) = False Then
                    IO.File.Copy(s, IO.Path.Combine(Ordner, IO.Path.GetFileName(s)))
                End If
            Next
        End If
    End Sub

End Module
