Public Class Form1
    ''' <summary>
    ''' Read by pasek when the backup ends: the duration is shown only when this is set.
    ''' </summary>
    Public czasTrwania As Boolean = False
    Private Const kanal As String = "Vm-backup"
    Private ReadOnly typyPlikow() As String = {"*", "Directory"}

    ''' <summary>
    ''' A list line is path|target folder|password. The password may be left out, and empty lines
    ''' are skipped.
    ''' </summary>
    Private Function wczytajListe(ByVal nazwaPliku As String) As List(Of String())
        Dim wiersze As New List(Of String())
        For Each linia As String In System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\Pliki\" & nazwaPliku)
            If linia.Trim() <> "" Then
                Dim pola() As String = linia.Split("|"c)
                wiersze.Add({pola(0), pola(1), If(pola.Length > 2, pola(2), "")})
            End If
        Next
        Return wiersze
    End Function

    ''' <summary>
    ''' Queues the files and folders to zip into the pasek that runs.
    ''' </summary>
    Public Sub wykonajKopie()
        For Each w In wczytajListe("pliki.cfg")
            pasek.pojedynczeplikiAkcja(True, w(0), w(1), Date.Today, w(2))
        Next
        For Each w In wczytajListe("foldery.cfg")
            pasek.folderyAkcja(w(0), w(1), Date.Today, w(2))
        Next
    End Sub

    ''' <summary>
    ''' Queues the files and folders to copy into the pasek that runs.
    ''' </summary>
    Public Sub wykonajKopie_kopiując()
        For Each w In wczytajListe("pliki_do_kopii.cfg")
            pasek.kopiowaniePliku(False, w(0), w(1), Date.Today, w(2))
        Next
        For Each w In wczytajListe("foldery_do_kopii.cfg")
            pasek.kopiowanie(w(0), w(1), w(2))
        Next
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        czasTrwania = CheckBox1.Checked
    End Sub

    ''' <summary>
    ''' pasek_Load queues the lists into the default instance shown here.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        blackscreen.Show()
        pasek.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim kopia As New save_data()
            kopia.wykonajKopie(SaveFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' The menu entry starts program 2, which hands the clicked path to the listener.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim exe As String = My.Application.Info.DirectoryPath & "\Vm-backup(Antena).exe"
        Dim menu As New Shell_context()
        For Each typ As String In typyPlikow
            menu.Rejestruj(typ, kanal, "Dodaj do kopii", """" & exe & """ ""%1""")
            menu.Rejestruj_ico(typ, kanal, exe)
        Next
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim menu As New Shell_context()
        For Each typ As String In typyPlikow
            menu.UsunRejestr(typ, kanal)
        Next
    End Sub
End Class
