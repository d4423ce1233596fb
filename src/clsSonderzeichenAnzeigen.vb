''' <summary>
''' Shows a language-specific set of special characters as a docked side form next to a parent form,
''' and inserts them into the text box that last had focus. The constructor reads the characters and
''' their shortcuts from a ".spc" file into a clsSonderzeichen list. The button click handler builds
''' and places the side form, and formMove keeps it attached while the user has not dragged it away.
''' TextGotFocus must be wired to each text box so that SonderzeichenEinfügen and the panel buttons
''' know where to insert. For French, an extra "(être) ...(e)" wrapper is offered by button and by
''' F7.
''' </summary>
Public Class clsSonderzeichenAnzeigen
    ''' <summary>
    ''' 0 places the side form to the left of the parent form; any other value places it to the
    ''' right.
    ''' </summary>
    Public Dock As Byte
    Private AusgewählteTextBox As TextBox
    Private WithEvents SonderzeichenForm As frmSonderzeichen
    Private cmdSonderzeichen As Button
    Private ParentForm As Form
    ''' <summary>
    ''' Last position set by this class, used by formMove to tell whether the user has moved the
    ''' side form.
    ''' </summary>
    Private SonderzeichenFormX, SonderzeichenFormY As Integer
    Private Sonderzeichen As New clsSonderzeichen
    Private Übersetzen As dllSprache.clsÜbersetzen
    Private ZusatzText As String

    Public Sub New(ByVal Sprache As String, ByVal Pfad As String, ByVal Übersetzen As dllSprache.clsÜbersetzen, ByVal SonderzeichenButton As Button, ByVal Form As Form)
        Dim Version As Integer
        Dim SonderzeichenDatei As IO.StreamReader = Nothing
        Dim neuSonderzeichen As Char
        Dim neuShortcut As Char
        Dim neuTaste As Integer

        ParentForm = Form
        cmdSonderzeichen = SonderzeichenButton
        ' If the file is missing, the button is hidden and Übersetzen and ZusatzText stay unset,
        ' so the side form must not be opened in that case.
        If IO.File.Exists(Pfad & Sprache & ".spc") Then
            Try
                SonderzeichenDatei = New IO.StreamReader(Pfad & Sprache & ".spc", System.Text.Encoding.UTF8, True)
                ' The first line holds the format version; the three lines after it are skipped.
                Version = SonderzeichenDatei.ReadLine
                SonderzeichenDatei.ReadLine()
                SonderzeichenDatei.ReadLine()
                SonderzeichenDatei.ReadLine()
                Do While SonderzeichenDatei.Peek <> -1
                    ' The first line is the inserted character and the next one its shortcut.
                    ' An empty line makes Chars(0) throw, which ends reading.
                    neuSonderzeichen = SonderzeichenDatei.ReadLine.Chars(0)
                    neuShortcut = SonderzeichenDatei.ReadLine.Chars(0)
                    ' Version 2 and later store a third line per entry with the modifier-key code;
                    ' older files imply Ctrl for every shortcut.
                    If Version >= 2 Then
                        neuTaste = SonderzeichenDatei.ReadLine
                        Sonderzeichen.Add(neuSonderzeichen, neuShortcut, neuTaste)
                    Else
                        Sonderzeichen.Add(neuSonderzeichen, neuShortcut, eTasten.Strg)
                    End If
                Loop
            Catch Ex As Exception
                ' A read error hides the button, but entries read before the error stay in the
                ' list.
                cmdSonderzeichen.Visible = False
            Finally
                If Not (SonderzeichenDatei Is Nothing) Then SonderzeichenDatei.Close()
            End Try
            Me.Übersetzen = Übersetzen
            ' ZusatzText is non-empty only for French, which turns on the extra wrapper button and
            ' the F7 key.
            If Sprache.ToLower = "french" Then
                ZusatzText = "(être) ...(e)"
            Else
                ZusatzText = String.Empty
            End If
        Else
            cmdSonderzeichen.Visible = False
        End If
    End Sub

    Public Sub cmdSonderzeichenAnzeigenClick()
        ' The click acts as a toggle: a visible side form is closed and disposed, otherwise a new
        ' one is built.
        If SonderzeichenForm IsNot Nothing AndAlso SonderzeichenForm.Visible Then
            SonderzeichenForm.Schließen()
            SonderzeichenForm.Dispose()
        Else
            SonderzeichenForm = New frmSonderzeichen
            ' Moves the new form far off-screen so it does not appear at a default spot before
            ' Left is set below.
            SonderzeichenForm.Left = 200000
            Übersetzen.ÜbersetzeControl(SonderzeichenForm)
            SonderzeichenAnzeigen()
            SonderzeichenForm.Show(ParentForm)
            ParentForm.Focus()
            ' Bottom-aligns the side form with the parent, clamped to the bottom of the primary
            ' working area.
            If ParentForm.Top + ParentForm.Height > Screen.PrimaryScreen.WorkingArea.Height Then
                SonderzeichenForm.Top = Screen.PrimaryScreen.WorkingArea.Height - SonderzeichenForm.Height
            Else
                SonderzeichenForm.Top = ParentForm.Top + ParentForm.Height - SonderzeichenForm.Height
            End If
            SonderzeichenFormY = SonderzeichenForm.Top
            If Dock = 0 Then
                ' Left dock: if the form would start left of the screen edge, it is pinned at x =
                ' 0 instead.
                If ParentForm.Left - SonderzeichenForm.Width < 0 Then
                    SonderzeichenForm.Left = 0
                Else
                    SonderzeichenForm.Left = ParentForm.Left - SonderzeichenForm.Width
                End If
            Else
                ' Right dock: if the form would run past the right edge of the working area, it is
                ' pushed back inside.
                If ParentForm.Right + SonderzeichenForm.Width > Screen.PrimaryScreen.WorkingArea.Width Then
                    SonderzeichenForm.Left = Screen.PrimaryScreen.WorkingArea.Width - SonderzeichenForm.Width
                Else
                    SonderzeichenForm.Left = ParentForm.Right
                End If
            End If
            SonderzeichenFormX = SonderzeichenForm.Left
            ' Mirrors the button image while the form is open; FormClosed mirrors it back.
            cmdSonderzeichen.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
            cmdSonderzeichen.Refresh()
        End If
        ' Returns focus to the last text box, since showing the form and clicking the button take
        ' it away.
        If AusgewählteTextBox IsNot Nothing Then
            Try
                AusgewählteTextBox.Focus()
            Catch
            End Try
        End If
    End Sub

    Public Sub formMove()
        If SonderzeichenForm IsNot Nothing AndAlso SonderzeichenForm.Visible Then
            ' Repositions only while the form is still exactly where this class last put it; once
            ' the user drags it, formMove leaves it alone.
            If SonderzeichenFormX = SonderzeichenForm.Left Then
                If SonderzeichenFormY = SonderzeichenForm.Top Then
                    If Dock = 0 Then
                        If ParentForm.Left - SonderzeichenForm.Width < 0 Then
                            SonderzeichenForm.Left = 0
                        Else
                            SonderzeichenForm.Left = ParentForm.Left - SonderzeichenForm.Width
                        End If
                    Else
                        If ParentForm.Right + SonderzeichenForm.Width > Screen.PrimaryScreen.WorkingArea.Width Then
                            SonderzeichenForm.Left = Screen.PrimaryScreen.WorkingArea.Width - SonderzeichenForm.Width
                        Else
                            SonderzeichenForm.Left = ParentForm.Right
                        End If
                    End If
                    SonderzeichenFormX = SonderzeichenForm.Left
                    If ParentForm.Top + ParentForm.Height > Screen.PrimaryScreen.WorkingArea.Height Then
                        SonderzeichenForm.Top = Screen.PrimaryScreen.WorkingArea.Height - SonderzeichenForm.Height
                    Else
                        SonderzeichenForm.Top = ParentForm.Top + ParentForm.Height - SonderzeichenForm.Height
                    End If
                    SonderzeichenFormY = SonderzeichenForm.Top
                End If
            End If
        End If
    End Sub

    Private Sub SonderzeichenForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles SonderzeichenForm.FormClosed
        cmdSonderzeichen.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        cmdSonderzeichen.Refresh()
    End Sub

    Public Sub SonderzeichenEinfügen(ByVal e As KeyEventArgs)
        Dim TastenCode As eTasten
        Dim shortcut As Char
        Dim index As Integer
        Dim Capslock As Boolean

        Try
            ' Only acts when the remembered text box is editable and currently holds focus.
            If (AusgewählteTextBox IsNot Nothing) AndAlso AusgewählteTextBox.ReadOnly = False AndAlso AusgewählteTextBox.Focused Then
                TastenCode = eTasten.Keine
                ' Builds the modifier combination as flags, e.g. Ctrl+Alt gives Strg Or Alt,
                ' matching how shortcuts are stored.
                If e.Control Then
                    TastenCode = eTasten.Strg
                End If
                If e.Alt Then
                    TastenCode = TastenCode Or eTasten.Alt
                End If
                ' Pressing only a modifier key is ignored, and so is any key pressed with neither
                ' Ctrl nor Alt.
                If (Sonderzeichen.Count > 0) AndAlso (e.KeyCode <> Keys.ShiftKey) AndAlso (e.KeyCode <> Keys.ControlKey) AndAlso (e.KeyCode <> Keys.Menu) AndAlso (TastenCode <> eTasten.Keine) Then
                    ' Letter key codes match the upper-case character codes, e.g. Keys.E gives
                    ' "E".
                    shortcut = ChrW(e.KeyCode)
                    If Char.ToUpper(shortcut) = shortcut Then
                        Try
                            Capslock = My.Computer.Keyboard.CapsLock
                        Catch ex As Exception
                            Capslock = False
                        End Try
                        ' Shift or Caps Lock alone gives upper case, and both together give lower
                        ' case, e.g. Ctrl+E without Shift and with Caps Lock off looks up "e" with
                        ' Strg.
                        If e.Shift Xor Capslock Then
                            shortcut = Char.ToUpper(shortcut)
                        Else
                            shortcut = Char.ToLower(shortcut)
                        End If
                        index = Sonderzeichen.IndexOfShortCut(shortcut, TastenCode)
                        If index > -1 Then
                            AusgewählteTextBox.Paste(Sonderzeichen.Sonderzeichen(index).Sonderzeichen)
                            ' Stops the key from also being typed once the character has been
                            ' pasted.
                            e.SuppressKeyPress = True
                        End If
                    End If
                ElseIf (e.KeyCode = Keys.F7) AndAlso Not String.IsNullOrEmpty(ZusatzText) Then
                    ' Wraps the text and selects the original part: "(être) " is 7 characters and
                    ' "(e)" is 3, so "allé" becomes "(être) allé(e)" (14 characters) with
                    ' characters 7 to 10 selected.
                    AusgewählteTextBox.Text = "(être) " & AusgewählteTextBox.Text & "(e)"
                    AusgewählteTextBox.SelectionStart = 7
                    AusgewählteTextBox.SelectionLength = AusgewählteTextBox.Text.Length - 10
                    e.SuppressKeyPress = True
                End If
            End If
        Catch
        End Try
    End Sub

    Friend Sub SonderzeichenAnzeigen()
        Dim I As Integer
        Dim aktivesFormular As Form = Nothing

        If Sonderzeichen.Count > 0 Then
            Try
                ' Finds the form whose active control has focus so focus can be given back after
                ' the panel is rebuilt.
                For I = 0 To Application.OpenForms.Count - 1
                    If Application.OpenForms(I).ActiveControl IsNot Nothing Then
                        If Application.OpenForms(I).ActiveControl.Focused Then
                            aktivesFormular = Application.OpenForms(I)
                            Exit For
                        End If
                    End If
                Next
                ' SonderzeichenForm must already exist; the click handler creates it before
                ' calling this.
                With SonderzeichenForm
                    .Visible = False
                    .SuspendLayout()
                    ' Clears the table first, so each call rebuilds the character panels from
                    ' scratch.
                    .tlpSonderzeichenAusland.Controls.Clear()
                    If Sonderzeichen.Count > 0 Then
                        SonderzeichenTLP(.tlpSonderzeichenAusland, Sonderzeichen)
                        .lblAusland.Visible = True
                        .tlpSonderzeichenAusland.Visible = True
                    Else
                        .lblAusland.Visible = False
                        .tlpSonderzeichenAusland.Visible = False
                    End If
                    .ResumeLayout(True)
                    .tlpSonderzeichenHost.Controls.Clear()
                    If aktivesFormular IsNot Nothing Then
                        aktivesFormular.Focus()
                    End If
                End With
            Catch
            End Try
        End If
    End Sub

    Private Sub SonderzeichenTLP(ByVal tlpSonderzeichen As TableLayoutPanel, ByVal tmpSonderzeichen As clsSonderzeichen)
        Dim index, I, y As Integer
        Dim indexs(-1) As Integer

        If Not String.IsNullOrEmpty(ZusatzText) Then
            ' The row count is half the cell count rounded up, for two cells per row; the wrapper
            ' button counts as one extra cell, e.g. 5 characters plus the wrapper give 3 rows.
            tlpSonderzeichen.RowCount = ((tmpSonderzeichen.Count + 1) \ 2) + ((tmpSonderzeichen.Count + 1) Mod 2)
        Else
            tlpSonderzeichen.RowCount = (tmpSonderzeichen.Count \ 2) + (tmpSonderzeichen.Count Mod 2)
        End If
        tlpSonderzeichen.RowStyles.Clear()
        For y = 0 To tlpSonderzeichen.RowCount - 1
            tlpSonderzeichen.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next
        With tmpSonderzeichen
            For I = 0 To .Count - 1
                ' First pass: each upper-case character whose lower-case form is also in the list
                ' is added right before it, so the pair stays together.
                If Char.IsUpper(.Sonderzeichen(I).Sonderzeichen) Then
                    index = .IndexOfSonderzeichen(Char.ToLower(.Sonderzeichen(I).Sonderzeichen))
                    If index > -1 Then
                        ReDim Preserve indexs(indexs.Length + 1)
                        ' Records both indices of the pair so the second pass skips them.
                        indexs(indexs.GetUpperBound(0) - 1) = I
                        indexs(indexs.GetUpperBound(0)) = index
                        tlpSonderzeichen.Controls.Add(ErstelleSonderzeichenPanel(.Sonderzeichen(I)))
                        tlpSonderzeichen.Controls.Add(ErstelleSonderzeichenPanel(.Sonderzeichen(index)))
                    End If
                End If
            Next
            ' Second pass adds every character not already placed as part of a pair, in list
            ' order.
            For I = 0 To .Count - 1
                If Array.IndexOf(indexs, I) = -1 Then
                    ReDim Preserve indexs(indexs.Length)
                    tlpSonderzeichen.Controls.Add(ErstelleSonderzeichenPanel(.Sonderzeichen(I)))
                End If
            Next
        End With
        ' The wrapper button is always the last cell.
        If Not String.IsNullOrEmpty(ZusatzText) Then
            Dim neuZusatzPanel As New Panel
            With neuZusatzPanel
                .Margin = New System.Windows.Forms.Padding(2, 2, 0, 2)
                Dim neuZusatzButton As New Button
                With neuZusatzButton
                    .Text = ZusatzText
                    .FlatStyle = FlatStyle.Popup
                    .AutoSize = True
                    .MaximumSize = New Drawing.Size(1000, 21)
                    ' Shares the click handler with the character buttons; it is told apart by its
                    ' text matching ZusatzText.
                    AddHandler .Click, AddressOf cmdSonderzeichenClick
                End With
                Dim neuZusatzLabel As New Label
                With neuZusatzLabel
                    .Text = "F7"
                    .AutoSize = True
                    .Left = neuZusatzButton.Right + 1
                End With
                .Height = neuZusatzButton.Height
                .Width = 96
                .Controls.Add(neuZusatzButton)
                .Controls.Add(neuZusatzLabel)
                ' Centres the F7 label vertically against the button.
                neuZusatzLabel.Top = neuZusatzButton.Height \ 2 - neuZusatzLabel.Height \ 2
                tlpSonderzeichen.Controls.Add(neuZusatzPanel)
            End With
        End If
    End Sub

    Private Function ErstelleSonderzeichenPanel(ByVal Sonderzeichen As clsEinSonderzeichen) As Panel
        Dim Panel As New Panel
        Dim Button As New Button
        Dim label As New Label

        With Panel
            .Margin = New System.Windows.Forms.Padding(2, 2, 0, 2)
            With Button
                .Text = Sonderzeichen.Sonderzeichen
                .FlatStyle = FlatStyle.Popup
                .Width = 27
                .Height = 21
                AddHandler .Click, AddressOf cmdSonderzeichenClick
            End With
            With label
                ' The label text is looked up by a key built from the modifier code and shortcut,
                ' e.g. "Key" & CInt(Strg) & "+e".
                .Text = Übersetzen.Übersetze("Key" & CInt(Sonderzeichen.Control) & "+" & CStr(Sonderzeichen.Shortcut))
                .AutoSize = True
                .Left = Button.Right + 1
            End With
            .Height = Button.Height
            .Width = 96
            .Controls.Add(Button)
            .Controls.Add(label)
            ' Centres the label vertically beside the fixed 21-pixel button.
            label.Top = Button.Height / 2 - label.Height / 2
        End With
        Return Panel
    End Function

    Public Sub cmdSonderzeichenClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ovButton As Button

        If AusgewählteTextBox IsNot Nothing Then
            ' Clicking the button takes focus away, so the text box's top-level parent is focused
            ' to hand focus back before Focused is checked.
            Dim ovParent As Control = AusgewählteTextBox
            Do While ovParent.Parent IsNot Nothing
                ovParent = ovParent.Parent
            Loop
            ovParent.Focus()
            If (AusgewählteTextBox IsNot Nothing) AndAlso AusgewählteTextBox.ReadOnly = False AndAlso AusgewählteTextBox.Focused Then
                ovButton = CType(sender, Button)
                ' The wrapper button applies the same "(être) ...(e)" wrapping as F7; every other
                ' button pastes its own text at the caret.
                If ovButton.Text = ZusatzText Then
                    AusgewählteTextBox.Text = "(être) " & AusgewählteTextBox.Text & "(e)"
                    AusgewählteTextBox.SelectionStart = 7
                    AusgewählteTextBox.SelectionLength = AusgewählteTextBox.Text.Length - 10
                Else
                    AusgewählteTextBox.Paste(ovButton.Text)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handler to attach to each text box's GotFocus; the last text box to get focus stays the
    ''' insertion target.
    ''' </summary>
    Public Sub TextGotFocus(ByVal sender As Object, ByVal e As EventArgs)
        AusgewählteTextBox = CType(sender, TextBox)
    End Sub
End Class

''' <summary>
''' Ordered list of special characters backed by an array that is Nothing while the list is empty.
''' </summary>
Friend Class clsSonderzeichen
    Private sSonderzeichen() As clsEinSonderzeichen


    Default Public Property Sonderzeichen(ByVal Index As Integer) As clsEinSonderzeichen
        Get
            Return sSonderzeichen(Index)
        End Get
        Set(ByVal Wert As clsEinSonderzeichen)
            sSonderzeichen(Index) = Wert
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            ' An empty list is held as Nothing, so Count maps it to 0.
            If sSonderzeichen Is Nothing Then
                Return 0
            Else
                Return sSonderzeichen.Length
            End If
        End Get
    End Property

    Public Function Add(ByVal Sonderzeichen As Char, ByVal Shortcut As Char, ByVal Control As eTasten) As Boolean
        ' ReDim to upper bound Count grows the array by one, e.g. from Nothing to length 1, so
        ' Count - 1 below then names the new last slot.
        ReDim Preserve sSonderzeichen(Count)
        sSonderzeichen(Count - 1) = New clsEinSonderzeichen
        sSonderzeichen(Count - 1).Sonderzeichen = Sonderzeichen
        sSonderzeichen(Count - 1).Shortcut = Shortcut
        sSonderzeichen(Count - 1).Control = Control
        Return True
    End Function

    Public Sub Remove(ByVal Index As Integer)
        ' Shifts the later entries down one place, then drops the last slot; removing the only
        ' entry leaves an empty array, which Count also reports as 0.
        For I = Index To sSonderzeichen.Length - 2
            sSonderzeichen(I) = sSonderzeichen(I + 1)
        Next
        ReDim Preserve sSonderzeichen(sSonderzeichen.Length - 2)
    End Sub

    Public Sub Clear()
        sSonderzeichen = Nothing
    End Sub

    Public Function IndexOfSonderzeichen(ByVal Sonderzeichen As Char) As Integer
        ' Returns the first exact, case-sensitive match, or -1.
        For I = 0 To Count - 1
            If Sonderzeichen = Me.sSonderzeichen(I).Sonderzeichen Then
                Return I
            End If
        Next
        Return -1
    End Function

    Public Function IndexOfShortCut(ByVal Shortcut As Char, ByVal Control As eTasten) As Integer
        For I = 0 To Count - 1
            ' Both the character and the whole modifier combination must match; the first match
            ' wins.
            If Shortcut = Me.sSonderzeichen(I).Shortcut AndAlso Control = Me.sSonderzeichen(I).Control Then
                Return I
            End If
        Next
        Return -1
    End Function

    Public Function Clone() As clsSonderzeichen
        Clone = New clsSonderzeichen
        If Me.sSonderzeichen IsNot Nothing Then
            ' Array.Clone is shallow, so the copy shares the same clsEinSonderzeichen objects with
            ' the original.
            Clone.sSonderzeichen = CType(Me.sSonderzeichen.Clone, clsEinSonderzeichen())
        End If
    End Function
End Class

''' <summary>
''' One entry: the inserted character, its shortcut character and the modifier combination that goes
''' with it.
''' </summary>
Friend Class clsEinSonderzeichen
    Friend Sonderzeichen As Char
    Friend Shortcut As Char
    Friend Control As eTasten
End Class
