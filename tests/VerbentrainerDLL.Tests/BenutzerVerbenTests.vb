Imports VerbentrainerDLL.BenutzerVerben

Public Class BenutzerVerbenTests
    <Fact>
    Public Sub StatistikdateiKommtGespeichertUndGeöffnetGleichZurück()
        Dim Ordner As String = NeuerOrdner()
        Dim Hauptdatei As Hauptverben.clsVerbenDatei = NeueFranzösischeDatei(Ordner)
        ' Opening a statistics file that does not exist yet gives defaults, among them the tense
        ' list {-1, 0, 1}.
        Dim Datei As New clsVerbenDatei("French", "Anna", Ordner)
        Assert.Equal({-1, 0, 1}, Datei.Einstellungen.Zeiten)
        Dim Verb As clsVerb = Datei.Verben.Add(Hauptdatei.Verben(1).Key)
        ' Adding a key that is already in the list returns Nothing, so a verb cannot be counted
        ' twice.
        Assert.Null(Datei.Verben.Add(Hauptdatei.Verben(1).Key))
        Verb.ZeitenStatistik(1).Falsch = 3
        Verb.ZeitenStatistik(2).Richtig = 2
        Verb.ZeitenStatistik(2).TippFehler = 1
        Datei.Einstellungen.Zeiten = {1, -1}
        Datei.Einstellungen.NurUnregelmäßige = True
        Datei.Speichern()

        ' Reopening reads Anna-French.uvb back from the same folder, the file that is copied
        ' further down.
        Dim Geöffnet As New clsVerbenDatei("French", "Anna", Ordner)
        Assert.Equal(1, Geöffnet.Verben.Count)
        Assert.Equal(Hauptdatei.Verben(1).Key, Geöffnet.Verben(0).Key)
        Assert.Equal(3, Geöffnet.Verben(0).ZeitenStatistik(1).Falsch)
        Assert.Equal(2, Geöffnet.Verben(0).ZeitenStatistik(2).Richtig)
        Assert.Equal(1, Geöffnet.Verben(0).ZeitenStatistik(2).TippFehler)
        Assert.Equal({1, -1}, Geöffnet.Einstellungen.Zeiten)
        Assert.True(Geöffnet.Einstellungen.NurUnregelmäßige)
        ' InfinitivImmer was never set and still comes back true, so untouched defaults survive
        ' the round trip.
        Assert.True(Geöffnet.Einstellungen.InfinitivImmer)

        NeueDatei(Ordner, "Spanish").Speichern()
        ' The copy still holds French inside, so opening it as Spanish must fail, and the message
        ' carries the stored language.
        IO.File.Copy(Ordner & "Anna-French.uvb", Ordner & "Anna-Spanish.uvb")
        Dim Fehler As Exception = Assert.ThrowsAny(Of Exception)(Function() New clsVerbenDatei("Spanish", "Anna", Ordner))
        Assert.Equal("FSEFrench", Fehler.Message)
    End Sub

    <Fact>
    Public Sub GetNextVerbWähltDasVerbMitAusgefüllterZeit()
        Dim Ordner As String = NeuerOrdner()
        Dim Hauptdatei As Hauptverben.clsVerbenDatei = NeueFranzösischeDatei(Ordner)
        Dim Datei As New clsVerbenDatei("French", "Anna", Ordner)
        For i As Integer = 0 To Hauptdatei.Verben.Count - 1
            Datei.Verben.Add(Hauptdatei.Verben(i).Key)
        Next
        ' Both the random and the most relevant choice skip "parler", whose tenses are empty; the
        ' random one may give up with -1.
        Dim Gewählt As Integer = 0
        For Versuch As Integer = 1 To 30
            ' Zeit starts at -5, outside every valid answer, so a value in {0, 1} proves that
            ' GetNextVerb wrote it back.
            Dim Zeit As Integer = -5
            Dim Index As Integer = Datei.Verben.GetNextVerb({0, 1}, Zeit, False, False)
            If Index > -1 Then
                Assert.Equal(Hauptdatei.Verben(0).Key, Datei.Verben(Index).Key)
                Assert.Contains(Zeit, {0, 1})
                Gewählt += 1
            End If
        Next
        ' Of 30 tries at least 21 must land on aller; the rest may be give-ups with -1.
        Assert.True(Gewählt > 20)

        ' Only irregular verbs: "aller" keeps a filled regular présent beside an empty irregular
        ' participle, so no verb has a tense to ask, and both choices give up with -1.
        Datei.Verben.hVerben(0).Zeiten(0).Unregelmäßig = False
        Datei.Verben.hVerben(0).Zeiten(1).Personen(0) = Nothing
        For Versuch As Integer = 1 To 30
            ' Each search runs on a task with a five-second wait, so a loop that never gives up
            ' fails the test instead of hanging it.
            Dim Suche As Threading.Tasks.Task(Of Integer) = Threading.Tasks.Task.Run(Function() Datei.Verben.GetNextVerb({0, 1}, 0, True, False))
            Assert.True(Suche.Wait(5000))
            Assert.Equal(-1, Suche.Result)
        Next
    End Sub

    <Fact>
    Public Sub GetÜbenRelevanzStelltOftFalschesVorBekanntes()
        Dim Vor3Tagen As Date = Now.AddDays(-3)
        Dim OftFalsch As New clsStatistik With {.Richtig = 1, .Falsch = 5, .ZuletztGelernt = Vor3Tagen}
        Dim Bekannt As New clsStatistik With {.Richtig = 10, .Falsch = 0, .ZuletztGelernt = Vor3Tagen}
        ' At the same age, one right and five wrong answers must rank above ten right and none
        ' wrong.
        Assert.True(OftFalsch.GetÜbenRelevanz() > Bekannt.GetÜbenRelevanz())
    End Sub

    ''' <summary>
    ''' Worked through the rules below: two wrong answers ten days ago give 90 + 2 × 13 + (10 + 1) =
    ''' 127, and thirteen wrong answers within the minute give 1 + 13 Mod 10 = 4.
    ''' </summary>
    <Fact>
    Public Sub GetÜbenRelevanzFolgtDenRegelnFürZeitUndAntworten()
        ' Answered within the last minute: 1 + Falsch Mod 10.
        Assert.Equal(4, New clsStatistik With {.Falsch = 13, .ZuletztGelernt = Now}.GetÜbenRelevanz())
        ' Never answered: 70 to 109, with no age bonus.
        Assert.InRange(New clsStatistik().GetÜbenRelevanz(), 70, 109)
        ' Only wrong answers: 90 + 13 per answer, plus days + 1.
        Assert.Equal(127, New clsStatistik With {.Falsch = 2, .ZuletztGelernt = Now.AddDays(-10)}.GetÜbenRelevanz())
        ' From 30 days on the age counts five times.
        Dim Vor29 As Integer = New clsStatistik With {.Richtig = 1, .ZuletztGelernt = Now.AddDays(-29)}.GetÜbenRelevanz()
        Dim Vor31 As Integer = New clsStatistik With {.Richtig = 1, .ZuletztGelernt = Now.AddDays(-31)}.GetÜbenRelevanz()
        Assert.Equal(40, Vor29)
        ' One right answer moves from 40 at 29 days to 166 at 31 days, the jump the fivefold age
        ' makes across the 30-day mark.
        Assert.Equal(166, Vor31)
    End Sub

    <Fact>
    Public Sub GetÜbenRelevanzEinesVerbsZähltNurAusgefüllteZeiten()
        Dim Ordner As String = NeuerOrdner()
        Dim Hauptdatei As Hauptverben.clsVerbenDatei = NeueFranzösischeDatei(Ordner)
        Dim Verb As New clsVerb(2)
        Verb.ZeitenStatistik(0).Falsch = 1
        Verb.ZeitenStatistik(2).Falsch = 2
        Dim Zeit As Integer
        ' "parler" has no filled tense, so only the infinitives remain, and they move no tense.
        Assert.Equal(0, Verb.GetÜbenRelevanz({0, 1}, Zeit, False, Hauptdatei.Verben(1), False))
        ' Zeit comes back as -2 from both parler calls, since no tense of that verb is picked.
        Assert.Equal(-2, Zeit)
        ' Setting the last argument to True lifts parler's result above 90, where False gave 0.
        Assert.True(Verb.GetÜbenRelevanz({0, 1}, Zeit, False, Hauptdatei.Verben(1), True) > 90)
        Assert.Equal(-2, Zeit)
        Assert.True(Verb.GetÜbenRelevanz({0, 1}, Zeit, False, Hauptdatei.Verben(0), False) > 100)
        ' With aller its filled tenses count, and tense 1 is the one returned.
        Assert.Equal(1, Zeit)
        Verb.ZuletztGelernt = Now
        ' Marking the verb as learnt just now pulls its score down into 1 to 4.
        Assert.InRange(Verb.GetÜbenRelevanz({0, 1}, Zeit, False, Hauptdatei.Verben(0), False), 1, 4)
    End Sub
End Class
