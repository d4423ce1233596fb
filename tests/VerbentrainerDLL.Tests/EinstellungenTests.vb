''' <summary>
''' Checks how a user's folder is filled and refreshed from the verb files shipped with the program.
''' MitInstalliertenVerben copies the test output's Verben folder to where the library looks and
''' deletes it afterwards, and both tests run inside it. StandardOrdner must copy without
''' overwriting. VerbenDateinUpdaten must copy a missing verb file, leave one that is no newer than
''' the stored date, and merge a newer one while recording its write time.
''' </summary>
Public Class EinstellungenTests
    ''' <summary>
    ''' Puts the shipped Verben folder beside the test host, where the library looks for it, as an
    ''' installer would, and removes it after the test.
    ''' </summary>
    Private Shared Sub MitInstalliertenVerben(ByVal Test As Action)
        Dim Mitgeliefert As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Verben")
        Dim Installiert As String = IO.Path.Combine(Application.StartupPath, "Verben")
        IO.Directory.CreateDirectory(Installiert)
        Try
            For Each Datei As String In IO.Directory.GetFiles(Mitgeliefert)
                IO.File.Copy(Datei, IO.Path.Combine(Installiert, IO.Path.GetFileName(Datei)), True)
            Next
            Test()
        Finally
            ' The installed folder is removed even when the test fails, so it does not leak into
            ' later tests.
            IO.Directory.Delete(Installiert, True)
        End Try
    End Sub

    <Fact>
    Public Sub StandardOrdnerKopiertDieMitgeliefertenDateienOhneZuÜberschreiben()
        MitInstalliertenVerben(
            Sub()
                ' The Benutzer subfolder is not created here, so StandardOrdner must cope with a
                ' missing folder.
                Dim Ordner As String = NeuerOrdner() & "Benutzer" & IO.Path.DirectorySeparatorChar
                StandardOrdner(Ordner)
                Assert.Equal(3, Öffne(Ordner, "French").Verben.Count)
                IO.File.WriteAllText(Ordner & "French.spc", "eigen")
                ' A second run must keep the user's own French.spc untouched.
                StandardOrdner(Ordner)
                Assert.Equal("eigen", IO.File.ReadAllText(Ordner & "French.spc"))
            End Sub)
    End Sub

    <Fact>
    Public Sub VerbenDateinUpdatenKopiertFehlendeUndMischtNeuereDateien()
        MitInstalliertenVerben(
            Sub()
                Dim Ordner As String = NeuerOrdner()
                Dim Installiert As String = IO.Path.Combine(Application.StartupPath, "Verben", "French.uvd")
                Dim Benutzer As New ComboBox
                Benutzer.Items.Add("Anna")
                Einstellungen = New clsEinstellungen(Ordner, Benutzer) With {.ZuletztGelernt = {"French"}}
                VerbenDateinUpdaten(Ordner)
                Assert.Equal(3, Öffne(Ordner, "French").Verben.Count)
                Assert.Equal(IO.File.GetLastWriteTime(Installiert), Einstellungen.LetztesVerbendateiUpdate)
                Dim Zeilen() As String = IO.File.ReadAllLines(Ordner & "Sprachen.ein")
                ' The sixth line holds the update time in UTC as yyyy-MM-ddTHH:mm:ssZ, and after
                ' the seventh come the user and the last learnt language.
                Assert.Equal(Einstellungen.LetztesVerbendateiUpdate.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ"), Zeilen(5))
                Assert.Equal({"Anna", "French"}, Zeilen.Skip(7))

                Dim Eigene As Hauptverben.clsVerbenDatei = Öffne(Ordner, "French")
                Eigene.Verben(0).Zeiten(0).Personen(0) = "parle!"
                ' The old change date lets the shipped présent "parle" win when the file is merged
                ' later.
                Eigene.Verben(0).GeändertAm = New Date(2000, 1, 1)
                Eigene.Verben.Remove(2)
                Eigene.Speichern()
                ' A shipped file no newer than the stored date is left alone, and nothing is saved.
                IO.File.Delete(Ordner & "Sprachen.ein")
                VerbenDateinUpdaten(Ordner)
                Assert.False(IO.File.Exists(Ordner & "Sprachen.ein"))
                Assert.Equal(2, Öffne(Ordner, "French").Verben.Count)

                ' One minute past the stored date makes the shipped file count as newer, so the
                ' merge runs.
                IO.File.SetLastWriteTime(Installiert, Einstellungen.LetztesVerbendateiUpdate.AddMinutes(1))
                VerbenDateinUpdaten(Ordner)
                Dim Gemischt As Hauptverben.clsVerbenDatei = Öffne(Ordner, "French")
                Assert.Equal(3, Gemischt.Verben.Count)
                Assert.Equal("parle", Gemischt.Verben(0).Zeiten(0).Personen(0))
                Assert.Equal(IO.File.GetLastWriteTime(Installiert), Einstellungen.LetztesVerbendateiUpdate)
                Assert.True(IO.File.Exists(Ordner & "Sprachen.ein"))
            End Sub)
    End Sub
End Class
