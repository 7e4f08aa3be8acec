Imports Ionic.Zip
Imports Microsoft.Win32
Imports Kopia_bezpieczeństwa

''' <summary>
''' Tests of program 1, driven through its forms: Form1's buttons start the work, and the results
''' are read from ListView3, the log, the target folder and the registry.
''' </summary>
Public Class KopiabezpieczestwaTests
    Inherits Pomoc

    ''' <summary>
    ''' The target folder lies inside dane, so Pomoc.Dispose deletes it with everything else.
    ''' </summary>
    Private ReadOnly cel As String = ws(dane) & "\cel"
    ''' <summary>
    ''' The log file lasts from test to test, so each test counts its lines first and checks only
    ''' the lines added after that.
    ''' </summary>
    Private ReadOnly dziennik As String = Path.Combine(pliki, "dziennik.txt")

    Public Sub New()
        Directory.CreateDirectory(cel)
    End Sub

    ''' <summary>
    ''' Writes the four lists, starts the backup with Form1's button, lets the test act while pasek
    ''' runs and pumps until it closes; returns the new ListView3 rows as "status|path".
    ''' </summary>
    Private Function kopia(ByVal plikiZip As String, ByVal folderyZip As String, ByVal plikiKopia As String, ByVal folderyKopia As String, Optional ByVal wTrakcie As Action(Of pasek) = Nothing) As String()
        File.WriteAllText(Path.Combine(pliki, "pliki.cfg"), plikiZip)
        File.WriteAllText(Path.Combine(pliki, "foldery.cfg"), folderyZip)
        File.WriteAllText(Path.Combine(pliki, "pliki_do_kopii.cfg"), plikiKopia)
        File.WriteAllText(Path.Combine(pliki, "foldery_do_kopii.cfg"), folderyKopia)
        ' This is Form1's default instance, the one the pasek code writes its rows to, so rows
        ' left by earlier tests are counted and skipped.
        Dim okno As Form1 = Kopia_bezpieczeństwa.My.MyProject.Forms.Form1
        okno.Show()
        Dim przed As Integer = okno.ListView3.Items.Count
        ' Button1 shows the default blackscreen and pasek, and pasek_Load queues the four lists
        ' written above.
        okno.Button1.PerformClick()
        Dim pasek As pasek = Application.OpenForms.OfType(Of pasek)().Single()
        ' The test's action runs before any pumping starts, so a handler it attaches sees every
        ' label change from the beginning.
        If wTrakcie IsNot Nothing Then wTrakcie(pasek)
        ' Pumps messages on this thread until pasek is disposed, and fails if that takes more than
        ' 30 seconds.
        czekaj(Function() pasek.IsDisposed)
        ' Each row becomes "status|path", taken from sub-items 1 and 2.
        Return okno.ListView3.Items.Cast(Of ListViewItem)().Skip(przed).Select(Function(w) w.SubItems(1).Text & "|" & w.SubItems(2).Text).ToArray()
    End Function

    Private Function noweWpisy(ByVal przed As Integer) As String()
        Return File.ReadAllLines(dziennik).Skip(przed).ToArray()
    End Function

    <Fact>
    Public Sub Kopia_pakuje_z_haslem_kopiuje_drzewa_i_zapisuje_dziennik()
        Directory.CreateDirectory(dane & "/zip/sub")
        Directory.CreateDirectory(dane & "/kat/pod")
        File.WriteAllText(dane & "/a.txt", "aaa")
        File.WriteAllText(dane & "/zip/sub/x.txt", "xxx")
        File.WriteAllText(dane & "/b.txt", "bbb")
        File.WriteAllText(dane & "/kat/pod/y.txt", "yyy")
        Dim przed As Integer = File.ReadAllLines(dziennik).Length
        Dim z As String = ws(dane)

        ' Only the a.txt line has a password ("tajne"). Its two trailing line breaks leave empty
        ' lines, which wczytajListe skips.
        Dim wiersze = kopia(z & "\a.txt|" & cel & "|tajne" & vbCrLf & vbCrLf, z & "\zip|" & cel, z & "\b.txt|" & cel, z & "\kat|" & cel)

        ' The rows follow the queuing order: zipped files, zipped folders, copied files, then
        ' copied folders.
        Assert.Equal({"spakowano plik|" & z & "\a.txt", "spakowano folder|" & z & "\zip", "skopiowano plik|" & z & "\b.txt", "skopiowano folder|" & z & "\kat"}, wiersze)
        ' Both zip jobs write into one archive in cel named after today's date. The file goes
        ' under "pliki/", and the folder keeps its own name and subfolders.
        Using zip As ZipFile = ZipFile.Read(cel & "\" & Date.Today & ".zip")
            Assert.Equal({"pliki/a.txt", "zip/", "zip/sub/", "zip/sub/x.txt"}, zip.EntryFileNames.OrderBy(Function(n) n).ToArray())
            ' Every file entry is expected to be encrypted, including x.txt, whose folder line had
            ' no password.
            Assert.All(zip.Where(Function(w) Not w.IsDirectory), Sub(w) Assert.True(w.UsesEncryption))
            Dim tresc As New MemoryStream()
            ' The folder entry opens with the password from the a.txt line.
            zip("zip/sub/x.txt").ExtractWithPassword(tresc, "tajne")
            Assert.Equal("xxx", Text.Encoding.UTF8.GetString(tresc.ToArray()))
        End Using
        Assert.Equal("bbb", File.ReadAllText(cel & "\b.txt"))
        Assert.Equal("yyy", File.ReadAllText(cel & "\kat\pod\y.txt"))
        Dim wpisy = noweWpisy(przed)
        ' One log line per job, in the same order as the rows.
        Assert.Equal(4, wpisy.Length)
        Assert.Contains(" spakowano plik do", wpisy(0))
        Assert.Contains("spakowano folder do", wpisy(1))
        Assert.Contains("skopiowano plik do", wpisy(2))
        Assert.Contains(" skopiowano do", wpisy(3))
    End Sub

    ''' <summary>
    ''' Clicks Anuluj once a worker puts the given text on a label, while it waits for the label.
    ''' </summary>
    Private Shared Function anulujPrzy(ByVal etykieta As Func(Of pasek, Label), ByVal tekst As String) As Action(Of pasek)
        ' Attached to the label's TextChanged event. It clicks pasek's Button1 (Anuluj) from
        ' inside the handler as soon as the label's text contains the given text.
        Return Sub(pasek) AddHandler etykieta(pasek).TextChanged, Sub(s, e) If CType(s, Label).Text.Contains(tekst) Then pasek.Button1.PerformClick()
    End Function

    <Fact>
    Public Sub Anuluj_zatrzymuje_kopiowanie_i_zapisuje_to_w_dzienniku()
        ' An 8192-byte file, since the array's upper bound is 8191.
        File.WriteAllBytes(dane & "/duzy.bin", New Byte(8191) {})
        File.WriteAllText(dane & "/b.txt", "bbb")
        Directory.CreateDirectory(dane & "/kat")
        Directory.CreateDirectory(dane & "/zip")
        Dim przed As Integer = File.ReadAllLines(dziennik).Length
        Dim z As String = ws(dane)
        Dim okno As pasek = Nothing

        ' Cancelled in the middle of a file: that file is deleted, and nothing after it is copied.
        kopia("", "", z & "\duzy.bin|" & cel & vbCrLf & z & "\b.txt|" & cel, z & "\kat|" & cel, Sub(pasek)
                                                                                              ' The pasek is kept so its button can be checked
                                                                                              ' after the backup ends.
                                                                                              okno = pasek
                                                                                              anulujPrzy(Function(p) p.Label6, "Kopiuje bajty")(pasek)
                                                                                          End Sub)
        ' Once the backup is cancelled, Button1 reads "Zamknij".
        Assert.Equal("Zamknij", okno.Button1.Text)
        ' The target stays empty: the interrupted duzy.bin is removed, and neither b.txt nor kat
        ' is copied.
        Assert.Empty(Directory.GetFileSystemEntries(cel))
        Assert.Contains(noweWpisy(przed), Function(w) w.EndsWith("--pakowanie anulowane (00)--"))

        ' Cancelled while zipping: no archive, and an existing copy is left as it was.
        File.WriteAllText(cel & "\b.txt", "stary")
        ' The existing copy is older than the source, so without the cancel it would be
        ' overwritten.
        File.SetLastWriteTime(cel & "\b.txt", Date.Now.AddHours(-1))
        kopia("", z & "\zip|" & cel, z & "\b.txt|" & cel, z & "\kat|" & cel, anulujPrzy(Function(p) p.Label3, "Pakowanie folderu"))
        ' Neither an archive nor kat appears in the target.
        Assert.Equal({"b.txt"}, Directory.GetFileSystemEntries(cel).Select(AddressOf Path.GetFileName))
        Assert.Equal("stary", File.ReadAllText(cel & "\b.txt"))
    End Sub

    <Fact>
    Public Sub Anuluj_w_kopiowaniu_folderu_usuwa_przerwany_plik_i_czeka_na_watek()
        Directory.CreateDirectory(dane & "/kat")
        File.WriteAllText(dane & "/kat/y.txt", "yyy")
        Dim przed As Integer = File.ReadAllLines(dziennik).Length

        ' The cancel fires as soon as Label5 shows the file being copied inside the folder.
        Dim wiersze = kopia("", "", "", ws(dane) & "\kat|" & cel, anulujPrzy(Function(p) p.Label5, "y.txt"))

        Assert.False(File.Exists(cel & "\kat\y.txt"))
        ' A cancelled folder copy adds no row to ListView3.
        Assert.Empty(wiersze)
        ' Exactly one new log line. The first 19 characters of each line are skipped before
        ' comparing.
        Assert.Equal({"--kopiowanie anulowane (01)--"}, noweWpisy(przed).Select(Function(w) w.Substring(19)))
    End Sub

    <Fact>
    Public Sub Ukryj_minimalizuje_czarny_ekran()
        ' With no jobs queued, the check for a minimized blackscreen runs inside the action, while
        ' the pump is kept going by czekaj.
        kopia("", "", "", "", Sub(pasek)
                                  pasek.Button2.PerformClick()
                                  czekaj(Function() Kopia_bezpieczeństwa.My.MyProject.Forms.blackscreen.WindowState = FormWindowState.Minimized)
                              End Sub)
    End Sub

    <Fact>
    Public Sub Plik_jest_nadpisywany_tylko_gdy_zrodlo_jest_nowsze()
        Dim zrodlo As String = ws(dane) & "\c.txt"
        File.WriteAllText(zrodlo, "nowy")
        File.WriteAllText(cel & "\c.txt", "stary")
        ' The target is an hour newer than the source, so the next run must leave it alone.
        File.SetLastWriteTime(cel & "\c.txt", Date.Now.AddHours(1))

        Assert.Equal({"plik jest aktualny|" & zrodlo}, kopia("", "", zrodlo & "|" & cel, ""))
        Assert.Equal("stary", File.ReadAllText(cel & "\c.txt"))

        ' Now the target is older than the source, so the same run overwrites it.
        File.SetLastWriteTime(cel & "\c.txt", Date.Now.AddHours(-1))
        Assert.Equal({"nadpisano plik|" & zrodlo}, kopia("", "", zrodlo & "|" & cel, ""))
        Assert.Equal("nowy", File.ReadAllText(cel & "\c.txt"))
    End Sub

    <Fact>
    Public Sub Brakujacy_plik_jest_zapisany_jako_nieudany_a_kopia_sie_konczy()
        Dim brak As String = ws(dane) & "\brak.txt"
        Dim przed As Integer = File.ReadAllLines(dziennik).Length

        ' A missing source gives a failed row, yet pasek still closes and kopia returns.
        Assert.Equal({"kopiowanie nieudane sprawdź dziennik zdarzeń!|" & brak}, kopia("", "", brak & "|" & cel, ""))
        Assert.Contains(noweWpisy(przed), Function(w) w.Contains("--kopiowanie nieudane--"))
    End Sub

    ''' <summary>
    ''' save_data ends with a message box: the test closes it once it shows.
    ''' </summary>
    Private Sub zamknijKomunikat(ByVal akcja As Action)
        ' A Windows Forms timer ticks on this thread, so it keeps firing inside the message box's
        ' modal loop.
        Dim zegar As New Timer With {.Interval = 100}
        AddHandler zegar.Tick, Sub()
                                   For Each okno As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       ' Closes the first modal form it finds and stops the timer,
                                       ' so only that one box is closed.
                                       If okno.Modal Then
                                           zegar.Stop()
                                           okno.Close()
                                       End If
                                   Next
                               End Sub
        zegar.Start()
        akcja()
        zegar.Dispose()
    End Sub

    <Fact>
    Public Sub Kopia_ustawien_zapisuje_szesc_plikow_i_staje_na_brakujacym()
        ' Each of the six files contains just its own name.
        Dim nazwy = {"kalendarz.cfg", "foldery_do_kopii.cfg", "foldery.cfg", "pliki.cfg", "pliki_do_kopii.cfg", "dziennik.txt"}
        For Each nazwa In nazwy
            File.WriteAllText(Path.Combine(pliki, nazwa), nazwa & vbCrLf)
        Next
        Dim bak As String = ws(dane) & "\ustawienia.bak"
        ' The expected backup holds the files' contents in this order, with a fixed separator line
        ' between each pair.
        Dim calosc = {"kalendarz.cfg", "*********************************", "foldery_do_kopii.cfg", "*********************************2", "foldery.cfg", "*********************************3", "pliki.cfg", "*********************************4", "pliki_do_kopii.cfg", "*********************************5", "dziennik.txt"}

        zamknijKomunikat(Sub() Call New save_data().wykonajKopie(bak))
        Assert.Equal(calosc, File.ReadAllLines(bak))

        ' pliki.cfg is the fourth file. Without it the backup stops after the third file and its
        ' separator, and the whole .bak is replaced rather than appended to.
        File.Delete(Path.Combine(pliki, "pliki.cfg"))
        zamknijKomunikat(Sub() Call New save_data().wykonajKopie(bak))
        Assert.Equal(calosc.Take(6), File.ReadAllLines(bak))
    End Sub

    <Fact>
    Public Sub Menu_Eksploratora_jest_dodawane_i_usuwane()
        ' The handler builds the path from the program folder, which is where the test assembly
        ' lives.
        Dim exe As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location) & "\Vm-backup(Antena).exe"
        Using okno As New Form1()
            okno.Show()
            okno.Button3.PerformClick()
            For Each typ In {"*", "Directory"}
                ' Each type gets a shell\Vm-backup key: its default value is the menu text and its
                ' Icon value is the exe path.
                Using klucz As RegistryKey = Registry.ClassesRoot.OpenSubKey(typ & "\shell\Vm-backup")
                    Assert.Equal("Dodaj do kopii", klucz.GetValue(Nothing))
                    Assert.Equal(exe, klucz.GetValue("Icon"))
                End Using
                ' The command passes the clicked path to the exe as one quoted argument.
                Using klucz As RegistryKey = Registry.ClassesRoot.OpenSubKey(typ & "\shell\Vm-backup\command")
                    Assert.Equal("""" & exe & """ ""%1""", klucz.GetValue(Nothing))
                End Using
            Next

            ' Button4 removes the whole Vm-backup key for both types.
            okno.Button4.PerformClick()
            For Each typ In {"*", "Directory"}
                Assert.Null(Registry.ClassesRoot.OpenSubKey(typ & "\shell\Vm-backup"))
            Next
        End Using
    End Sub
End Class
