''' <summary>
''' Shows the paths that reach the listener. Column 0 ticks a row for the backup, 1 is the path,
''' 2 ticks zipping rather than copying, and 3 is the target folder typed by the user.
''' </summary>
Public Class Dodawanieplikow

    ''' <summary>
    ''' Appends each ticked row as path|target to the list that program 1 reads for it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For Each wiersz As DataGridViewRow In DataGridView1.Rows
            If wiersz.Cells(0).Value = True Then
                Dim lista As String
                If System.IO.Directory.Exists(wiersz.Cells(1).Value) Then
                    lista = If(wiersz.Cells(2).Value = True, "foldery.cfg", "foldery_do_kopii.cfg")
                Else
                    lista = If(wiersz.Cells(2).Value = True, "pliki.cfg", "pliki_do_kopii.cfg")
                End If
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\Pliki\" & lista, wiersz.Cells(1).Value & "|" & wiersz.Cells(3).Value & Environment.NewLine)
            End If
        Next
        Me.Close()
    End Sub
End Class
