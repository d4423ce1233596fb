''' <summary>
''' Checks the special-character helper on a shown form. It reads French.spc from the folder,
''' inserts characters into the focused text box on matching keys, and opens and closes its panel
''' from the button.
''' </summary>
Public Class SonderzeichenTests
    <Fact>
    Public Sub SonderzeichenWerdenGeladenEingefügtUndAngezeigt()
        Dim Ordner As String = NeuerOrdner()
        IO.File.WriteAllLines(Ordner & "French.spc", {"2", "French", "", "", "é", "e", "1", "Ç", "c", "3"})
        Dim Übersetzen As New dllSprache.clsÜbersetzen(EnglishÜbersetzung)
        Using Form As New Form, Knopf As New Button With {.Image = New Bitmap(8, 8)}, Feld As New TextBox
            Form.Controls.Add(Knopf)
            Form.Controls.Add(Feld)
            Dim Sonderzeichen As New clsSonderzeichenAnzeigen("French", Ordner, Übersetzen, Knopf, Form)
            ' The focus handler tells the helper which box receives the characters; showing the
            ' form and pumping messages lets the focus arrive.
            AddHandler Feld.GotFocus, AddressOf Sonderzeichen.TextGotFocus
            Form.Show()
            Feld.Focus()
            Application.DoEvents()

            Dim StrgE As New KeyEventArgs(Keys.Control Or Keys.E)
            Sonderzeichen.SonderzeichenEinfügen(StrgE)
            Assert.Equal("é", Feld.Text)
            ' SuppressKeyPress marks the key as used, so no plain e is typed as well.
            Assert.True(StrgE.SuppressKeyPress)
            ' The modifier must match too: "Ç" lies on Ctrl+Alt+c, not on Ctrl+c.
            Dim StrgC As New KeyEventArgs(Keys.Control Or Keys.C)
            Sonderzeichen.SonderzeichenEinfügen(StrgC)
            Assert.False(StrgC.SuppressKeyPress)
            Sonderzeichen.SonderzeichenEinfügen(New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.C))
            Assert.Equal("éÇ", Feld.Text)
            ' F7 wraps a French form for être.
            Sonderzeichen.SonderzeichenEinfügen(New KeyEventArgs(Keys.F7))
            ' F7 puts "(être) " in front and "(e)" behind, so "éÇ" becomes "(être) éÇ(e)".
            Assert.Equal("(être) éÇ(e)", Feld.Text)

            Sonderzeichen.cmdSonderzeichenAnzeigenClick()
            Dim Panel As frmSonderzeichen = Application.OpenForms.OfType(Of frmSonderzeichen).Single()
            Assert.True(Panel.Visible)
            Assert.Equal("Special characters", Panel.Text)
            Assert.NotNull(FindeControl(Panel, "Ctrl+e"))
            Assert.NotNull(FindeControl(Panel, "Ctrl+Alt+c"))
            Sonderzeichen.cmdSonderzeichenAnzeigenClick()
            ' A second click closes the panel and disposes it.
            Assert.True(Panel.IsDisposed)
        End Using
    End Sub
End Class
