Imports System.ComponentModel

Public Class KonjugationTests
    <Fact>
    Public Sub EditorZeigtDasVerbUndSchreibtÄnderungenZurück()
        Dim Ordner As String = NeuerOrdner()
        Dim Datei As Hauptverben.clsVerbenDatei = NeueFranzösischeDatei(Ordner)
        Dim Übersetzen As New dllSprache.clsÜbersetzen(DeutschÜbersetzung)
        ' The button carries an image because the special-character helper flips it while its
        ' panel is shown.
        Using Form As New Form, Knopf As New Button With {.Image = New Bitmap(8, 8)}, Editor As New uscVerbKonjugation
            Form.Controls.Add(Editor)
            Editor.ZeigeTextFelder(Datei.SprachArt, Übersetzen, New clsSonderzeichenAnzeigen("French", Ordner, Übersetzen, Knopf, Form))
            Editor.Verb = Datei.Verben(0)
            Assert.NotNull(FindeControl(Editor, "Französisch"))
            Assert.NotNull(FindeControl(Editor, "Konjugationen"))
            ' Fields are found by keys such as I|1 for the second infinitive and Z|0|5 for tense
            ' 0, person 5.
            Assert.Equal("aller", FindeControl(Editor, "I|1").Text)
            Assert.Equal("vont", FindeControl(Editor, "Z|0|5").Text)
            Assert.Equal("allé", FindeControl(Editor, "Z|1|0").Text)

            Dim Geändert As Integer = 0
            AddHandler Editor.ZeitGeändert, Sub() Geändert += 1
            Dim Feld As Control = FindeControl(Editor, "Z|0|1")
            Feld.Text = "  vas   bien "
            ' Validation is called directly; it stores the text with runs of spaces collapsed and
            ' trimmed and raises ZeitGeändert once.
            Editor.TextBoxValidate(Feld, New CancelEventArgs)
            Assert.Equal("vas bien", Datei.Verben(0).Zeiten(0).Personen(1))
            Assert.Equal(1, Geändert)

            ' Only the infinitive of the file's own language must not be empty.
            Dim Eigener As New CancelEventArgs, Fremder As New CancelEventArgs
            FindeControl(Editor, "I|1").Text = ""
            Editor.TextBoxValidate(FindeControl(Editor, "I|1"), Eigener)
            ' An empty own infinitive cancels validation and sets NichtAusmachen, yet the empty
            ' text is still stored.
            Assert.True(Eigener.Cancel)
            Assert.True(Editor.NichtAusmachen)
            Assert.Equal("", Datei.Verben(0).Infinitive(1))
            FindeControl(Editor, "I|0").Text = ""
            Editor.TextBoxValidate(FindeControl(Editor, "I|0"), Fremder)
            Assert.False(Fremder.Cancel)
            Assert.Equal("", Datei.Verben(0).Infinitive(0))

            ' Switching to parler, which starts regular, shows the checkbox acting on a fresh
            ' verb.
            Editor.Verb = Datei.Verben(1)
            Assert.False(Datei.Verben(1).Unregelmäßig)
            ' Ticking the irregular box marks every tense of the shown verb irregular.
            CType(FindeControl(Editor, "chkVerbUnregelmäßig"), CheckBox).Checked = True
            Assert.True(Datei.Verben(1).Zeiten.All(Function(Zeit) Zeit.Unregelmäßig))
        End Using
    End Sub
End Class
