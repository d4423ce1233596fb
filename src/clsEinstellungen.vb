''' <summary>
''' Saves the program settings and, for each user listed in the combo box, that user's name and
''' last-learned entry to "Sprachen.ein" in the storage folder. The file is written as UTF-8 text
''' with one value per line, starting with the format number 5 and then the three dates as UTC text.
''' ZuletztGelernt needs at least as many entries as cmbBenutzer has items. Any exception while
''' writing is caught and dropped, so the caller gets no sign of a failed or partial save.
''' </summary>
Public Class clsEinstellungen
    Private SpeicherungsOrdner As String
    Public ZuletztGelernt() As String
    Public ProgrammSprache As String
    Public AutoUpdate As Boolean
    Public LetztesUpdate, LetztesVerbendateiUpdate, Installationsdatum As Date
    Public ÄnderungenSchicken As Boolean
    Private cmbBenutzer As ComboBox

    ''' <summary>
    ''' SpeicherungsOrdner must end in a path separator; cmbBenutzer lists the users whose names
    ''' Speichern writes.
    ''' </summary>
    Public Sub New(ByVal SpeicherungsOrdner As String, ByVal cmbBenutzer As ComboBox)
        Me.SpeicherungsOrdner = SpeicherungsOrdner
        Me.cmbBenutzer = cmbBenutzer
    End Sub

    Public Sub Speichern()
        Try
            Using Datei As New IO.StreamWriter(SpeicherungsOrdner & "Sprachen.ein", False, System.Text.Encoding.UTF8)

                Datei.WriteLine(5)
                Datei.WriteLine(ProgrammSprache)
                Datei.WriteLine(AutoUpdate)
                Datei.WriteLine(ÄnderungenSchicken)
                Datei.WriteLine(LetztesUpdate.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ"))
                Datei.WriteLine(LetztesVerbendateiUpdate.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ"))
                Datei.WriteLine(Installationsdatum.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ"))

                ' Writes one name line and one ZuletztGelernt line per user, so the two lists are
                ' paired by index.
                For x = 0 To cmbBenutzer.Items.Count - 1
                    Datei.WriteLine(cmbBenutzer.Items(x))
                    Datei.WriteLine(ZuletztGelernt(x))
                Next

            End Using

        Catch
        End Try
    End Sub
End Class
