Imports System.Reflection
Imports Dodaj_pliki_do_listy
Imports TheCodeKing.Net.Messaging

''' <summary>
''' Tests of program 2: the channel handler that fills Dodawanieplikow, and that form's button,
''' which appends ticked rows to program 1's lists. Pomoc empties those lists and creates a fresh
''' data folder before each test.
''' </summary>
Public Class DodajplikidolistyTests
    Inherits Pomoc

    ''' <summary>
    ''' This is a real file rather than a folder, so Directory.Exists is false for it and
    ''' Button1_Click sends its rows to the pliki lists.
    ''' </summary>
    Private ReadOnly plik As String = ws(dane) & "\a.txt"

    Public Sub New()
        ' Pomoc's constructor has already created dane by the time this runs, so the file can be
        ' written.
        File.WriteAllText(plik, "aaa")
    End Sub

    <Fact>
    Public Sub Sciezki_z_kanalu_pokazuja_okno_z_wierszami()
        ' The handler is private and shared in Module1, so it is found by reflection and called
        ' directly, without going through the UDP channel.
        Dim odbior As MethodInfo = GetType(Module1).GetMethod("listener_MessageReceived", BindingFlags.NonPublic Or BindingFlags.Static)
        ' Four messages go in: a registration notice, an existing file, an existing folder and a
        ' path that does not exist. The two-row assertion below shows that only the existing paths
        ' become rows.
        For Each wiadomosc In {"Zarejestrowano kanał Vm-backup", plik, ws(dane), ws(dane) & "\brak"}
            odbior.Invoke(Nothing, {Nothing, New XDMessageEventArgs(New DataGram(wiadomosc))})
        Next

        ' Single also checks that all four messages went into one window rather than one window
        ' each.
        Dim okno As Dodawanieplikow = Application.OpenForms.OfType(Of Dodawanieplikow)().Single()
        Dim wiersze = okno.DataGridView1.Rows
        Assert.Equal(2, wiersze.Count)
        Assert.Equal({True, plik, True}, {wiersze(0).Cells(0).Value, wiersze(0).Cells(1).Value, wiersze(0).Cells(2).Value})
        Assert.Equal({True, ws(dane), True}, {wiersze(1).Cells(0).Value, wiersze(1).Cells(1).Value, wiersze(1).Cells(2).Value})
        ' Only the folder row, row 1, gets this colour on its target cell.
        Assert.Equal(Color.FromArgb(192, 255, 255), wiersze(1).Cells(3).Style.BackColor)
        ' The file row's target cell keeps the default style.
        Assert.Equal(Color.Empty, wiersze(0).Cells(3).Style.BackColor)
        ' Closing the window means a later test's OfType(...).Single() does not find it.
        okno.Close()
    End Sub

    <Fact>
    Public Sub Dodaj_dopisuje_zaznaczone_wiersze_do_list_programu_1()
        Using okno As New Dodawanieplikow()
            okno.Show()
            ' The first four rows cover every pairing of file or folder with zip or copy, so each
            ' list gets exactly one line.
            okno.DataGridView1.Rows.Add(True, plik, True, "\cel1")
            okno.DataGridView1.Rows.Add(True, plik, False, "\cel2")
            okno.DataGridView1.Rows.Add(True, ws(dane), True, "\cel3")
            okno.DataGridView1.Rows.Add(True, ws(dane), False, "\cel4")
            ' This row is unticked, so "\cel5" must appear in no list.
            okno.DataGridView1.Rows.Add(False, plik, True, "\cel5")
            okno.Button1.PerformClick()
            ' Button1_Click ends with Me.Close, so the window is already hidden before Using
            ' disposes it.
            Assert.False(okno.Visible)
        End Using

        ' The written line is path|target with no password field, and it is the file's only line
        ' because Pomoc left the list empty.
        Assert.Equal({plik & "|\cel1"}, File.ReadAllLines(Path.Combine(pliki, "pliki.cfg")))
        Assert.Equal({plik & "|\cel2"}, File.ReadAllLines(Path.Combine(pliki, "pliki_do_kopii.cfg")))
        Assert.Equal({ws(dane) & "|\cel3"}, File.ReadAllLines(Path.Combine(pliki, "foldery.cfg")))
        Assert.Equal({ws(dane) & "|\cel4"}, File.ReadAllLines(Path.Combine(pliki, "foldery_do_kopii.cfg")))
    End Sub
End Class
