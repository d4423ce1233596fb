Imports VerbentrainerDLL.Hauptverben

Public Class VerbenDateiTests
    <Fact>
    Public Sub VerbdateiKommtGespeichertUndGeöffnetGleichZurück()
        Dim Ordner As String = NeuerOrdner()
        ' The new file starts with French as its only language, so Infinitive(0) below is the
        ' French one.
        Dim Datei As clsVerbenDatei = NeueDatei(Ordner, "French")
        Datei.ZeitHinzufügen("présent", 6, "je|tu|il|nous|vous|ils")
        Dim Verb As clsVerb = Datei.Verben.Add()
        Verb.Infinitive(0) = "aller"
        Verb.Zeiten(0).Personen(1) = "vas"
        Verb.Zeiten(0).Unregelmäßig = True
        Datei.InfinitivHinzufügen("English")
        Datei.InfinitivHinzufügen("German", 0)
        ' Naming a language that is already present moves it: {French} becomes {French, English},
        ' then {German, French, English}, then {German, English, French}, and German at 2 gives
        ' {English, French, German}, with each verb's infinitives moving along.
        Datei.InfinitivHinzufügen("English", 1)
        Verb.Infinitive(1) = "to go"
        Verb.Infinitive(0) = "gehen"
        Datei.InfinitivHinzufügen("German", 2)
        ' A tense added after the verb gives it a one-person slot at once.
        Datei.ZeitHinzufügen("participe passé", 1, "leer")
        Datei.Verben(0).Zeiten(1).Personen(0) = "allé"
        Datei.Speichern()

        Dim Geöffnet As clsVerbenDatei = Öffne(Ordner, "French")
        Assert.Equal({"English", "French", "German"}, Geöffnet.SprachArt.Infinitive.iInfinitiv)
        Assert.Equal("participe passé", Geöffnet.SprachArt.Zeiten(1).Name)
        Assert.Equal(1, Geöffnet.SprachArt.Zeiten(1).AnzahlPersonen)
        Assert.Equal("je|tu|il|nous|vous|ils", Geöffnet.SprachArt.Zeiten(0).PersonenNamen)
        Assert.Equal(1, Geöffnet.Verben.Count)
        With Geöffnet.Verben(0)
            Assert.Equal(Verb.Key, .Key)
            Assert.Equal({"to go", "aller", "gehen"}, .Infinitive)
            ' Persons never set come back as empty strings, not Nothing.
            Assert.Equal({"", "vas", "", "", "", ""}, .Zeiten(0).Personen)
            Assert.True(.Zeiten(0).Unregelmäßig)
            Assert.Equal("allé", .Zeiten(1).Personen(0))
            Assert.False(.Zeiten(1).Unregelmäßig)
        End With
    End Sub

    <Fact>
    Public Sub SpanischeZusammengesetzteFormenWerdenBeimÖffnenErgänztUndLeerGespeichert()
        Dim Ordner As String = NeuerOrdner()
        Dim Datei As clsVerbenDatei = NeueDatei(Ordner, "Spanish")
        ' Nine six-person tenses, 0 to 8, then the participle as tense 9.
        For t As Integer = 0 To 8
            Datei.ZeitHinzufügen("Zeit" & t, 6, "yo|tú|él|nosotros|vosotros|ellos")
        Next
        Datei.ZeitHinzufügen("participio", 1, "leer")
        Dim Verb As clsVerb = Datei.Verben.Add()
        Verb.Infinitive(0) = "hablar"
        Verb.Zeiten(9).Personen(0) = "hablado"
        ' Tense 5 person 1 is written by hand, so it must not be overwritten when forms are
        ' composed.
        Verb.Zeiten(5).Personen(1) = "has habladito"
        Datei.Speichern()

        Dim Geöffnet As clsVerbenDatei = Öffne(Ordner, "Spanish")
        ' Opening fills tense 5's empty persons from the participle, as in "ha hablado", keeps the
        ' hand-written form and leaves tense 0 empty.
        Assert.Equal("ha hablado", Geöffnet.Verben(0).Zeiten(5).Personen(2))
        Assert.Equal("has habladito", Geöffnet.Verben(0).Zeiten(5).Personen(1))
        Assert.Equal("", Geöffnet.Verben(0).Zeiten(0).Personen(0))

        Geöffnet.Speichern()
        Dim Zeit5 As Xml.XmlElement = LeseXml(Ordner & "Spanish.uvd").SelectSingleNode("Verbentrainer/Verben/Verb/Zeiten/Zeit[@Index='5']")
        ' Saving writes the filled form back as empty and keeps the hand-written one.
        Assert.Equal("", Zeit5.GetAttribute("Person2"))
        Assert.Equal("has habladito", Zeit5.GetAttribute("Person1"))

        ' A verb without a node for one tense still opens, and that tense stays Nothing.
        Dim Dokument As Xml.XmlDocument = LeseXml(Ordner & "Spanish.uvd")
        Dim Zeiten As Xml.XmlNode = Dokument.SelectSingleNode("Verbentrainer/Verben/Verb/Zeiten")
        Zeiten.RemoveChild(Zeiten.SelectSingleNode("Zeit[@Index='5']"))
        ' File.Create truncates the file, and the document is gzipped again so the library reads
        ' it as before.
        Using Zip As New IO.Compression.GZipStream(IO.File.Create(Ordner & "Spanish.uvd"), IO.Compression.CompressionMode.Compress)
            Dokument.Save(Zip)
        End Using
        Assert.Null(Öffne(Ordner, "Spanish").Verben(0).Zeiten(5))
    End Sub

    <Fact>
    Public Sub CompareToOldErkenntEinGeändertesVerb()
        Dim Ordner As String = NeuerOrdner()
        NeueFranzösischeDatei(Ordner)
        Dim Alt As String = Ordner & "French.uvd"
        Dim Datei As clsVerbenDatei = Öffne(Ordner, "French")
        ' An untouched file compares equal to itself on disk.
        Assert.False(Datei.CompareToOld(Alt, False))

        Datei.Verben(1).Zeiten(0).Personen(0) = "parle"
        Assert.True(Datei.CompareToOld(Alt, False))

        Dim Vorher As Date = Datei.Verben(0).GeändertAm
        Datei.Verben(1).GeändertAm = New Date(2000, 1, 1)
        ' With True, the changed verb is stamped with the current time while the unchanged one
        ' keeps its date.
        Assert.False(Datei.CompareToOld(Alt, True))
        Assert.True(Datei.Verben(1).GeändertAm > Now.AddMinutes(-1))
        Assert.Equal(Vorher, Datei.Verben(0).GeändertAm)

        Dim Neu As clsVerbenDatei = Öffne(Ordner, "French")
        Neu.Verben.Add()
        ' An added verb counts as a change.
        Assert.True(Neu.CompareToOld(Alt, False))
    End Sub

    <Fact>
    Public Sub NeueDateiHinzufügenÜbernimmtNeueUndSpäterGeänderteVerben()
        ' Settings must exist because the merge consults LetztesVerbendateiUpdate, as the last
        ' call shows.
        mdlVerbentrainerDLL.Einstellungen = New clsEinstellungen(NeuerOrdner(), New ComboBox)
        Dim Benutzer As String = NeuerOrdner(), Neu As String = NeuerOrdner()
        NeueFranzösischeDatei(Benutzer)
        Dim Neue As clsVerbenDatei = Öffne(Benutzer, "French")
        Neue.Dateiname = Neu & "French.uvd"
        Neue.Verben(0).Zeiten(0).Personen(0) = "vais!"
        Neue.Verben(0).GeändertAm = Now.AddDays(1)
        Neue.Verben(1).Zeiten(0).Personen(0) = "parle"
        ' Verb 0 was changed a day ahead and is taken over; verb 1 was changed a day back and is
        ' not, so parler's présent stays empty.
        Neue.Verben(1).GeändertAm = Now.AddDays(-1)
        Neue.Verben.Add().Infinitive = {"essen", "manger", "to eat"}
        Neue.InfinitivHinzufügen("Spanish", 0)
        Neue.Speichern()

        Dim Datei As clsVerbenDatei = Öffne(Benutzer, "French")
        ' Welsh and futur exist only in the user's file and must survive the merge.
        Datei.InfinitivHinzufügen("Welsh")
        Datei.ZeitHinzufügen("futur", 6, "je|tu|il|nous|vous|ils")
        Assert.True(Datei.NeueDateiHinzufügen(Neu & "French.uvd"))

        Dim Gemischt As clsVerbenDatei = Öffne(Benutzer, "French")
        ' The languages of both files are kept: the new file's Spanish leads and the user's Welsh
        ' comes last.
        Assert.Equal({"Spanish", "German", "French", "English", "Welsh"}, Gemischt.SprachArt.Infinitive.iInfinitiv)
        Assert.Equal("futur", Gemischt.SprachArt.Zeiten(2).Name)
        ' Verbs from the new file get an empty infinitive for Welsh and six persons for futur.
        Assert.Equal("", Gemischt.Verben(0).Infinitive(4))
        Assert.Equal(6, Gemischt.Verben(0).Zeiten(2).Personen.Length)
        Assert.Equal(3, Gemischt.Verben.Count)
        Assert.Equal("vais!", Gemischt.Verben(0).Zeiten(0).Personen(0))
        Assert.Equal("", Gemischt.Verben(1).Zeiten(0).Personen(0))
        Assert.Equal("manger", Gemischt.Verben(2).Infinitive(2))

        mdlVerbentrainerDLL.Einstellungen.LetztesVerbendateiUpdate = Now.AddDays(1)
        ' With the stored update date a day ahead, the same file brings nothing and the call
        ' returns False.
        Assert.False(Datei.NeueDateiHinzufügen(Neu & "French.uvd"))
    End Sub

    <Fact>
    Public Sub ItalienischeDateiMitPartizipVerschiebtDieZeitenDerVerben()
        mdlVerbentrainerDLL.Einstellungen = New clsEinstellungen(NeuerOrdner(), New ComboBox)
        Dim Benutzer As String = NeuerOrdner(), Neu As String = NeuerOrdner()
        Dim Alt As clsVerbenDatei = NeueDatei(Benutzer, "Italian")
        For Each Zeit As String In {"presente", "passato", "futuro"}
            Alt.ZeitHinzufügen(Zeit, 6, "io|tu|lui|noi|voi|loro")
        Next
        Dim Verb As clsVerb = Alt.Verben.Add()
        Verb.Infinitive(0) = "parlare"
        Verb.Zeiten(0).Personen(0) = "parlo"
        Verb.Zeiten(1).Personen(0) = "parlai"
        Verb.Zeiten(2).Personen(0) = "parlerò"
        Alt.Speichern()

        Dim Neue As clsVerbenDatei = NeueDatei(Neu, "Italian")
        ' Two one-person tenses in front of the old three shift every old tense up by two: passato
        ' goes from 1 to 3, and parlare's persons read "", "", parlo, parlai, parlerò.
        Neue.ZeitHinzufügen("gerundio", 1, "leer")
        Neue.ZeitHinzufügen("participo", 1, "leer")
        For Each Zeit As String In {"presente", "passato", "futuro"}
            Neue.ZeitHinzufügen(Zeit, 6, "io|tu|lui|noi|voi|loro")
        Next
        Neue.Speichern()

        Assert.True(Öffne(Benutzer, "Italian").NeueDateiHinzufügen(Neu & "Italian.uvd"))
        Dim Gemischt As clsVerbenDatei = Öffne(Benutzer, "Italian")
        Assert.Equal(5, Gemischt.SprachArt.Zeiten.Count)
        Assert.Equal("passato", Gemischt.SprachArt.Zeiten(3).Name)
        Assert.Equal({"", "", "parlo", "parlai", "parlerò"},
                     Gemischt.Verben(0).Zeiten.Select(Function(Zeit) Zeit.Personen(0)).ToArray())
    End Sub
End Class
