''' <summary>
''' Plays the library's caller: prepares the user's folder and settings, then shows French's first
''' verb in the conjugation editor with the special-character panel beside it.
''' </summary>
Module Programm
    Sub Main()
        ' The path ends in a separator, the folder form that the library and its tests append file
        ' names to.
        Dim Ordner As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Verbentrainer") & IO.Path.DirectorySeparatorChar
        StandardOrdner(Ordner)
        Dim Benutzer As New ComboBox
        Benutzer.Items.Add(Environment.UserName)
        ' The settings are created before VerbenDateinUpdaten runs, because that call records its
        ' update date in them and writes them to Sprachen.ein.
        Einstellungen = New clsEinstellungen(Ordner, Benutzer) With {.ZuletztGelernt = {"French"}}
        VerbenDateinUpdaten(Ordner)
        Dim Übersetzen As New dllSprache.clsÜbersetzen(DeutschÜbersetzung)
        Dim Datei As New Hauptverben.clsVerbenDatei(Ordner)
        Datei.Öffnen("French")

        Dim Form As New Form With {.Text = "Verbentrainer", .Icon = VerbentrainerIcon, .ClientSize = New Size(400, 400)}
        Dim Editor As New uscVerbKonjugation With {.Dock = DockStyle.Fill}
        ' An arrow that the panel flips while it is shown.
        Dim Pfeil As New Bitmap(16, 16)
        Using Zeichnen As Graphics = Graphics.FromImage(Pfeil)
            Zeichnen.FillPolygon(Brushes.Black, {New Point(4, 2), New Point(12, 8), New Point(4, 14)})
        End Using
        Dim Knopf As New Button With {.Image = Pfeil, .Text = Übersetzen.Übersetze("lblSonderzeichen"), .AutoSize = True,
                                      .TextImageRelation = TextImageRelation.ImageBeforeText, .Dock = DockStyle.Bottom}
        ' Adding the editor before the button makes WinForms dock the button first, so the filling
        ' editor takes only the space above it.
        Form.Controls.Add(Editor)
        Form.Controls.Add(Knopf)
        Dim Sonderzeichen As New clsSonderzeichenAnzeigen("French", Ordner, Übersetzen, Knopf, Form)
        ' The fields for the file's languages and tenses are built before a verb is assigned to
        ' fill them.
        Editor.ZeigeTextFelder(Datei.SprachArt, Übersetzen, Sonderzeichen)
        Editor.Verb = Datei.Verben(0)

        AddHandler Knopf.Click, Sub() Sonderzeichen.cmdSonderzeichenAnzeigenClick()
        AddHandler Form.Move, Sub() Sonderzeichen.formMove()
        ' Closing writes both the verb file and the settings, so edits made in the editor are
        ' kept.
        AddHandler Form.FormClosing,
            Sub()
                Datei.Speichern()
                Einstellungen.Speichern()
            End Sub

        Application.Run(Form)
    End Sub
End Module
