''' <summary>
''' A form whose Schließen method lets other code close it.
''' </summary>
Public Class frmSonderzeichen
    Public Sub Schließen()
        Me.Close()
    End Sub
End Class
