' Runs one backup pass in a progress window. Work is queued into separate lists through the four
' public queuing methods, and after the form loads a one-shot timer starts it. BackgroundWorker1
' packs queued files and folders into one DotNetZip archive at zipPath, then copies queued single
' files. Its completion always starts BackgroundWorker2, which mirrors queued folders level by
' level and copies a file only when the target is missing or older. Both workers share the queues,
' the label and progress-bar helpers and two result lists; when BackgroundWorker2 ends, the
' journal is written, the results go to Form1.ListView3 and the form closes.
Imports Ionic.Zip
Imports System.IO
Imports System.Linq.Enumerable
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class pasek
    ''' <summary>
    ''' Set in pasek_Load; BackgroundWorker2_RunWorkerCompleted subtracts it to report how long the
    ''' run took.
    ''' </summary>
    Dim startTime As New DateTime
    ''' <summary>
    ''' One archive path for the whole run. Each queuing call overwrites it, so the last queued item
    ''' decides where the single archive is saved.
    ''' </summary>
    Dim zipPath As String
    ''' <summary>
    ''' Files to pack as (flag, source file path, target folder, date, password).
    ''' </summary>
    Dim list_plikowDoSpakowania As New List(Of Tuple(Of Boolean, String, String, DateTime, String))
    ''' <summary>
    ''' Single files to copy, in the same tuple shape as the pack list; Item3 is the destination
    ''' folder.
    ''' </summary>
    Dim list_plikowDokopii As New List(Of Tuple(Of Boolean, String, String, DateTime, String))
    ''' <summary>
    ''' Folders to pack as (source folder, target folder, date, password).
    ''' </summary>
    Dim list_folderowDoSpakowania As New List(Of Tuple(Of String, String, DateTime, String))
    ''' <summary>
    ''' Folders to mirror as (source folder, destination folder, third text).
    ''' </summary>
    Dim list_folderowDoSkopiowania As New List(Of Tuple(Of String, String, String))
    ''' <summary>
    ''' Journal lines, appended to Pliki\dziennik.txt when BackgroundWorker2 completes. Synchronized,
    ''' as Button1_Click adds to it while a worker does.
    ''' </summary>
    Dim listaZdarzen As IList = ArrayList.Synchronized(New List(Of String))
    ''' <summary>
    ''' Result rows (time, message, path) shown in Form1.ListView3. The workers add to it, and it is
    ''' read only after BackgroundWorker2 completes.
    ''' </summary>
    Dim tupleNaForme1 As New List(Of Tuple(Of String, String, String))
    ''' <summary>
    ''' Set by Button1 when BackgroundWorker1 is cancelled; BackgroundWorker1_RunWorkerCompleted
    ''' passes it on to BackgroundWorker2.
    ''' </summary>
    Dim _cancel As Boolean = False
    ''' <summary>
    ''' Target folder of the item being packed. SaveProgress runs during the later Save, so it shows
    ''' the value left by the last packed item.
    ''' </summary>
    Dim target As String
    ''' <summary>
    ''' True only during the single-file copy, when ReportProgress percentages go to ProgressBar2;
    ''' during packing, SaveProgress drives that bar instead.
    ''' </summary>
    Dim raportProgress As Boolean = False
    Dim nazwa As String = ""
    Dim starter As Boolean = True

    Private Sub pasek_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set before any RunWorkerAsync, because ReportProgress and CancelAsync throw on a worker
        ' without these flags.
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.WorkerSupportsCancellation = True
        ' These calls run before the maximum is computed, so whatever they queue through the
        ' public methods is counted in it.
        Form1.wykonajKopie()
        Form1.wykonajKopie_kopiując()

        startTime = Date.Now
        'wyliczenie paska progressbar1
        ProgressBar1.Maximum = (list_plikowDoSpakowania.Count + list_plikowDokopii.Count + list_folderowDoSkopiowania.Count + list_folderowDoSpakowania.Count + 1)
        ProgressBar1.Minimum = 0

        Application.DoEvents()
        ' Work starts from the timer rather than here, so Load returns and the form can show
        ' before the workers run.
        Timer1.Start()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The labels switch to the cancelling message at once; the workers may still overwrite
        ' them until they see the pending cancel.
        Label5.Text = "Trwa anulowanie!"
        Label3.Text = "Trwa anulowanie!"
        Label6.Text = "Trwa anulowanie!"
        Label4.Text = "Trwa anulowanie!"


        ' Only a running worker is cancelled. _cancel lets the chain also cancel BackgroundWorker2
        ' once BackgroundWorker1 finishes.
        If BackgroundWorker1.IsBusy = True Then
            BackgroundWorker1.CancelAsync()
            _cancel = True

            Button1.Text = "Zamknij"
            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "--pakowanie anulowane (00)--")
        End If

        ' Either way this form and blackscreen close in BackgroundWorker2_RunWorkerCompleted, once
        ' the worker has stopped using their controls.
        If BackgroundWorker2.IsBusy = True Then
            BackgroundWorker2.CancelAsync()
            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "--kopiowanie anulowane (01)--")
        End If

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopping first makes the tick fire only once.
        Timer1.Stop()

        ' With nothing to pack or copy file by file, BackgroundWorker1 is skipped and the folder
        ' mirror starts directly; otherwise the mirror starts from
        ' BackgroundWorker1_RunWorkerCompleted.
        If (list_plikowDokopii.Count > 0) Or (list_folderowDoSpakowania.Count > 0) Or (list_plikowDoSpakowania.Count > 0) Then
            BackgroundWorker1.RunWorkerAsync()
        Else
            BackgroundWorker2.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Queues one file for the archive and recomputes zipPath from the target folder and the date's
    ''' default string form. Example: target D:\Kopie gives D:\Kopie\&lt;date text&gt;.zip.
    ''' </summary>
    Public Sub pojedynczeplikiAkcja(ByVal _pojedyncze_pliki_pakuje As Boolean, ByVal _plik As String, ByVal _folderDocelowySciezka As String, ByVal Data As Date, ByVal _haslo_do_spakowanych_plikow As String)

        zipPath = _folderDocelowySciezka & "\" & Data & ".zip"

        list_plikowDoSpakowania.Add(Tuple.Create(_pojedyncze_pliki_pakuje, _plik, _folderDocelowySciezka, Data, _haslo_do_spakowanych_plikow))

    End Sub
    ''' <summary>
    ''' Queues one folder for the archive; like the file variant, it overwrites zipPath.
    ''' </summary>
    Public Sub folderyAkcja(ByVal _folder As String, ByVal _folderDocelowySciezka As String, ByVal Data As Date, ByVal _haslo_do_spakowanych_plikow As String)

        zipPath = _folderDocelowySciezka & "\" & Data & ".zip"
        list_folderowDoSpakowania.Add(Tuple.Create(_folder, _folderDocelowySciezka, Data, _haslo_do_spakowanych_plikow))


    End Sub
    ''' <summary>
    ''' Queues a folder for BackgroundWorker2's mirror copy; zipPath is left untouched.
    ''' </summary>
    Public Sub kopiowanie(ByVal _folder As String, ByVal _folderDocelowySciezka As String, ByVal _haslo_do_spakowanych_plikow As String)
        list_folderowDoSkopiowania.Add(Tuple.Create(_folder, _folderDocelowySciezka, _haslo_do_spakowanych_plikow))

    End Sub
    ''' <summary>
    ''' Queues a single file for copying by BackgroundWorker1. It still overwrites zipPath, which
    ''' both the cancel log line and the archive save use.
    ''' </summary>
    Public Sub kopiowaniePliku(ByVal _pojedyncze_pliki_pakuje As Boolean, ByVal _plik As String, ByVal _folderDocelowySciezka As String, ByVal Data As Date, ByVal _haslo_do_spakowanych_plikow As String)
        zipPath = _folderDocelowySciezka & "\" & Data & ".zip"
        list_plikowDokopii.Add(Tuple.Create(_pojedyncze_pliki_pakuje, _plik, _folderDocelowySciezka, Data, _haslo_do_spakowanych_plikow))
    End Sub

    ''' <summary>
    ''' Archive step, then single-file copy, both on the worker thread, so every control access goes
    ''' through Invoke or the set helpers.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        'pakowanie plików/folderów / otwarcie/zapis pliku zipa
        Dim zip1 As Ionic.Zip.ZipFile = New ZipFile()

        ' A cancel before any work logs one cancelled row, sets e.Cancel and skips the archive;
        ' the copy loop below then stops at its first cancellation check.
        If BackgroundWorker1.CancellationPending = True Then
            tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "skopiowano plik", " Anulowano"))
            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + " Anulowano" + vbTab + "skopiowano plik do" + vbTab + zipPath)
            zip1.Dispose()

            e.Cancel = True
        Else

            ' SaveProgress fires only during zip1.Save below, updating labels and bars for each
            ' entry.
            AddHandler zip1.SaveProgress, AddressOf SaveProgress

            ' The password comes only from the first entry of each pack list. When both lists have
            ' one, the folder list's is set last and is the one kept.
            If list_plikowDoSpakowania.Count > 0 Then
                If list_plikowDoSpakowania(0).Item5 <> "" Then
                    zip1.Password = list_plikowDoSpakowania(0).Item5
                End If
            End If
            If list_folderowDoSpakowania.Count > 0 Then
                If list_folderowDoSpakowania(0).Item4 <> "" Then
                    zip1.Password = list_folderowDoSpakowania(0).Item4
                End If
            End If


            If list_plikowDoSpakowania.Count = 0 Then
                'nie ma czego pakować
            Else

                raportProgress = False
                    ' Each file goes into the archive folder pliki. A failure is logged and the
                    ' loop goes on, and the overall bar moves either way.
                    For i = 0 To list_plikowDoSpakowania.Count - 1
                        target = list_plikowDoSpakowania(i).Item3
                        Try
                            ' RTrim drops trailing spaces from the stored path. UpdateFile
                            ' replaces an entry of the same name, so a file queued twice appears
                            ' once.
                            zip1.UpdateFile(RTrim(list_plikowDoSpakowania(i).Item2), "pliki")

                            tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "spakowano plik", list_plikowDoSpakowania(i).Item2))
                            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_plikowDoSpakowania(i).Item2 + vbTab + " spakowano plik do" + vbTab + zipPath)
                        Catch ex As Exception
                            tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "pakowanie nieudane sprawdź dziennik zdarzeń!", list_plikowDoSpakowania(i).Item2))
                            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "--pakowanie nieudane--" + ex.ToString)

                        End Try
                        ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
                    Next


            End If

            If list_folderowDoSpakowania.Count = 0 Then

            Else

                raportProgress = False

                ' Each folder is checked for cancel before and after AddDirectory, which only
                ' registers entries; the data is compressed and written during Save.
                For i = 0 To list_folderowDoSpakowania.Count - 1
                    setLabelTxt("Pakowanie folderu: " & list_folderowDoSpakowania(i).Item1, Label3)
                    setLabelTxt2("Trwa obliczanie czasu pakowania, nie zamykaj okna! Duża liczba plików, folderów lub ich duży rozmiar może spowolnić ten proces. Nie martw się, jeśli trwa to trochę dłużej.", Label5)
                    setLabelTxt2("Trwa obliczanie czasu pakowania, nie zamykaj okna!", Label6)
                    If BackgroundWorker1.CancellationPending = True Then
                        Exit For
                    Else



                            target = list_folderowDoSpakowania(i).Item2
                            ' The archive folder name is the last path segment: C:\Dane\Projekty
                            ' becomes Projekty. A path ending in a backslash gives an empty last
                            ' segment.
                            Dim splited() As String = list_folderowDoSpakowania(i).Item1.Split("\")

                            Try
                                If BackgroundWorker1.CancellationPending = True Then
                                    zip1.Dispose()
                                    Exit For
                                End If

                                zip1.AddDirectory(list_folderowDoSpakowania(i).Item1, splited(splited.Count - 1))


                                If BackgroundWorker1.CancellationPending = True Then
                                    zip1.Dispose()
                                    Exit For
                                End If

                                tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "spakowano folder", list_folderowDoSpakowania(i).Item1))
                                listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_folderowDoSpakowania(i).Item1 + vbTab + "spakowano folder do" + vbTab + zipPath)

                            Catch ex As Exception
                                tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "pakowanie nieudane sprawdź dziennik zdarzeń!", list_folderowDoSpakowania(i).Item1))
                                listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "--pakowanie nieudane--" + ex.ToString)
                            End Try

                        ' Advances the overall bar even when AddDirectory failed, so the step
                        ' count matches the queue length.
                        ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
                    End If

                Next


            End If

            ' Save runs only when nothing was cancelled and at least one item was queued, so an
            ' empty or cancelled run writes no archive.
            If BackgroundWorker1.CancellationPending = False Then
                If list_folderowDoSpakowania.Count = 0 And list_plikowDoSpakowania.Count = 0 Then
                Else


                    zip1.Save(zipPath)
                End If


            End If
        End If
        zip1.Dispose()

        ' Single-file copy runs after the archive step. Cancellation is checked before each file
        ' and per buffer; a file cut short is deleted, so that the next run copies it again.
        If list_plikowDokopii.Count = 0 Then

        Else

            ' From here, ReportProgress percentages drive ProgressBar2, and ProgressBar3 counts
            ' files at one step each.
            raportProgress = True
            ProgressBar3.Invoke(Sub()
                                    ProgressBar3.Value = 0
                                End Sub)

            ProgressBar3.Invoke(Sub()
                                    ProgressBar3.Maximum = list_plikowDokopii.Count
                                End Sub)

            For i = 0 To list_plikowDokopii.Count - 1
                If BackgroundWorker1.CancellationPending = True Then
                    e.Cancel = True
                    Exit For
                End If

                setLabelTxt("Kopiowanie pliku: " & list_plikowDokopii(i).Item2, Label3)
                setLabelTxt("do : " & list_plikowDokopii(i).Item3, Label4)

                ' nazwaPlik is the text after the last backslash; the copy keeps that name in the
                ' destination folder Item3.
                Dim splited() As String = list_plikowDokopii(i).Item2.Split("\")
                Dim nazwaPlik As String = splited(splited.Count - 1)

                Try

                    ' The source is opened with FileShare.ReadWrite, so a file another process
                    ' holds open for writing can still be read.
                    Dim odczyt As New FileStream(list_plikowDokopii(i).Item2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

                    ' An existing copy is overwritten only when the source's last write time is
                    ' later; an equal or newer copy counts as current and is skipped.
                    If File.Exists(list_plikowDokopii(i).Item3 & "\" & nazwaPlik) Then
                        'LastWriteTime
                        If File.GetLastWriteTime(list_plikowDokopii(i).Item2) > File.GetLastWriteTime(list_plikowDokopii(i).Item3 & "\" & nazwaPlik) Then
                            ' FileMode.Create truncates the old copy at once, so after a cancel
                            ' and the delete below, no copy of this file remains.
                            Dim zapis As New FileStream(list_plikowDokopii(i).Item3 & "\" & nazwaPlik, FileMode.Create, FileAccess.Write, FileShare.None)
                            Dim readbit As Integer
                            Dim _Length As Long = odczyt.Length
                            Dim _Buffer(4096) As Byte

                            ' Reads up to 4096 bytes per pass until the position reaches the
                            ' length taken at the start; a zero-length file skips the loop and
                            ' yields an empty copy.
                            Do While odczyt.Position < _Length
                                If BackgroundWorker1.CancellationPending = True Then
                                    e.Cancel = True
                                    Exit Do
                                End If


                                ' Floating-point division, then narrowing to Integer: position
                                ' 2048 of 8192 reports 25.
                                BackgroundWorker1.ReportProgress(odczyt.Position / _Length * 100)
                                setLabelTxt("Kopiuje bajty : (" & odczyt.Position.ToString & "/" & _Length.ToString & ")", Label6)

                                readbit = odczyt.Read(_Buffer, 0, 4096)
                                zapis.Write(_Buffer, 0, readbit)

                            Loop

                            zapis.Flush()
                            zapis.Close()
                            odczyt.Close()
                            ' Both streams are closed before the delete, which would fail on a
                            ' file still held open. Exit For leaves e.Cancel set for
                            ' RunWorkerCompleted.
                            If e.Cancel = True Then
                                File.Delete(list_plikowDokopii(i).Item3 & "\" & nazwaPlik)
                                Exit For
                            End If
                            tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "nadpisano plik", list_plikowDokopii(i).Item2))
                            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_plikowDokopii(i).Item2 + vbTab + "nadpisano plik do" + vbTab + list_plikowDokopii(i).Item3)

                            ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
                            ProgressBar3.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar3)

                        Else
                            ' A skipped file still advances both bars, so the counts stay in step
                            ' with the queue.
                            odczyt.Close()
                            ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
                            ProgressBar3.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar3)

                            tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "plik jest aktualny", list_plikowDokopii(i).Item2))
                            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_plikowDokopii(i).Item2 + vbTab + "w lokalizacji znajduje się aktualny plik" + vbTab + list_plikowDokopii(i).Item3)
                        End If

                    Else
                        ' No copy exists yet, so the same buffered copy runs as on the overwrite
                        ' path.
                        Dim zapis As New FileStream(list_plikowDokopii(i).Item3 & "\" & nazwaPlik, FileMode.Create, FileAccess.Write, FileShare.None)

                        Dim readbit As Integer
                        Dim _Length As Long = odczyt.Length
                        Dim _Buffer(4096) As Byte
                        Do While odczyt.Position < _Length
                            If BackgroundWorker1.CancellationPending = True Then
                                e.Cancel = True
                                Exit Do
                            End If


                            BackgroundWorker1.ReportProgress(odczyt.Position / _Length * 100)

                            setLabelTxt("Kopiuje bajty : (" & odczyt.Position.ToString & "/" & _Length.ToString & ")", Label6)

                            readbit = odczyt.Read(_Buffer, 0, 4096)
                            zapis.Write(_Buffer, 0, readbit)

                        Loop


                        zapis.Flush()
                        zapis.Close()
                        odczyt.Close()
                        If e.Cancel = True Then
                            File.Delete(list_plikowDokopii(i).Item3 & "\" & nazwaPlik)
                            Exit For
                        End If

                        tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "skopiowano plik", list_plikowDokopii(i).Item2))
                        listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_plikowDokopii(i).Item2 + vbTab + "skopiowano plik do" + vbTab + list_plikowDokopii(i).Item3)

                        ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
                        ProgressBar3.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar3)
                    End If

                Catch ex As Exception
                    ' Any failure for this file is logged together with the destination, and the
                    ' next file is tried.
                    tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "kopiowanie nieudane sprawdź dziennik zdarzeń!", list_plikowDokopii(i).Item2))
                    listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "--kopiowanie nieudane--" + "(" & (list_plikowDokopii(i).Item3) & nazwaPlik & ")" + ex.ToString)

                End Try
            Next

        End If

    End Sub
    ''' <summary>
    ''' Runs on the UI thread: called from a worker, it re-invokes itself through Invoke, which
    ''' blocks until the label is set.
    ''' </summary>
    Private Sub setLabelTxt2(ByVal text As String, ByVal lbl As Label)
        If lbl.InvokeRequired Then
            lbl.Invoke(New setLabelTxtInvoker2(AddressOf setLabelTxt2), text, lbl)
        Else
            lbl.Text = text
        End If
    End Sub
    ''' <summary>
    ''' Same marshaling as setLabelTxt2, used for the path and counter labels.
    ''' </summary>
    Private Sub setLabelTxt(ByVal text As String, ByVal lbl As Label)
        If lbl.InvokeRequired Then
            lbl.Invoke(New setLabelTxtInvoker(AddressOf setLabelTxt), text, lbl)
        Else
            lbl.Text = text
        End If
    End Sub

    ''' <summary>
    ''' Adds val to a bar on the UI thread, but only while Value + 1 stays within Maximum; once the
    ''' bar is full, further steps are dropped. Example: Maximum 8 and Value 8 ignores the step.
    ''' </summary>
    Private Sub addProgress(ByVal val As Integer, ByVal progressba As ProgressBar)
        If progressba.InvokeRequired Then
            progressba.Invoke(New addProgressInvoker(AddressOf addProgress), val, progressba)
        Else
            If progressba.Value + 1 > progressba.Maximum Then
            Else
                progressba.Value += val
            End If

        End If
    End Sub
    ''' <summary>
    ''' Folder mirror: for each queued pair, copies the source folder as a subfolder of the
    ''' destination, walking the tree level by level and copying only new or newer files.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        'kopiowanie folderów    '// kopiowanie pliku (oszczędzanie, sprawdzanie zmian i kopiowanie zmian)
        If BackgroundWorker2.CancellationPending = True Then
            tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "skopiowano plik", " Anulowano"))
            listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + " Anulowano" + vbTab + "skopiowano plik do" + vbTab + zipPath)
            e.Cancel = True


        Else

            For w = 0 To list_folderowDoSkopiowania.Count - 1

                If BackgroundWorker2.CancellationPending = True Then
                    e.Cancel = True
                    Exit For
                End If


                setLabelTxt("Kopiowanie plików: " & list_folderowDoSkopiowania(w).Item1, Label3)
                setLabelTxt("do : " & list_folderowDoSkopiowania(w).Item2, Label4)

                ' When source and destination are equal after RTrim, the pair is refused and
                ' logged, but the overall bar still advances.
                If RTrim(list_folderowDoSkopiowania(w).Item1) <> RTrim(list_folderowDoSkopiowania(w).Item2) Then

                    ' C:\Dane\Projekty splits into nazwa Projekty and source C:\Dane\, the parent
                    ' with a trailing backslash that is stripped from the paths below.
                    Dim splited() As String = list_folderowDoSkopiowania(w).Item1.Split("\")
                    Dim nazwa = splited(splited.Count - 1)
                    Dim source As String = ""
                    For i As Integer = 0 To splited.Count - 2
                        source = source & splited(i) & "\"
                    Next

                    Dim licznik_kopiowanie As Integer = 0
                    'ZLICZANIE PLIKÓW W FOLDERZE
                    Dim folderSize As Integer = System.IO.Directory.GetFiles(list_folderowDoSkopiowania(w).Item1, "*.*", SearchOption.AllDirectories).Length

                    UstawProgressbar(folderSize, ProgressBar3)
                    setLabelTxt("Skopiowano (0/" + folderSize.ToString + ")", Label6)

                    ' folders holds the current level of the tree, starting with the source folder
                    ' itself.
                    Dim folders As New List(Of String)()
                    folders.Add(list_folderowDoSkopiowania(w).Item1)

                    ' Breadth-first walk: the files of each level are copied and its subfolders
                    ' gathered into list2, which becomes the next level; the loop ends on an empty
                    ' level or on cancel.
                    While True
                        If BackgroundWorker2.CancellationPending = True Then
                            e.Cancel = True
                            Exit While
                        Else
                            Dim list2 As New List(Of String)()

                            If folders.Count = 0 Then
                                Exit While
                            Else
                                For Each folder As String In folders
                                    If BackgroundWorker2.CancellationPending = True Then
                                        e.Cancel = True

                                        Exit For
                                    End If

                                    Dim di As New DirectoryInfo(folder)
                                    ' The relative path keeps the top folder name:
                                    ' C:\Dane\Projekty\Sub becomes Projekty\Sub and is mirrored as
                                    ' destination\Projekty\Sub.
                                    Dim sciezkaWzgledna As String = folder.Replace("/", "\").Replace(source, "")

                                    ' Each level's target folder is created before its files are
                                    ' written; CreateDirectory also creates any missing parents.
                                    If Not System.IO.Directory.Exists(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna) Then
                                        System.IO.Directory.CreateDirectory(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna)
                                    End If

                                    For Each fsi As FileSystemInfo In di.GetFileSystemInfos()

                                        If BackgroundWorker2.CancellationPending = True Then
                                            e.Cancel = True

                                            Exit For
                                        End If

                                        If TypeOf fsi Is System.IO.FileInfo Then

                                            Try


                                                Dim odczyt As New FileStream(fsi.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                                                setLabelTxt(fsi.FullName, Label5)

                                                ' Same newer-only rule as for single files,
                                                ' comparing the entry's LastWriteTime with the
                                                ' existing copy's.
                                                If File.Exists(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna & "\" & fsi.Name) Then
                                                    'LastWriteTime

                                                    If fsi.LastWriteTime > File.GetLastWriteTime(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna & "\" & fsi.Name) Then
                                                        Dim zapis As New FileStream(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna & "\" & fsi.Name, FileMode.Create, FileAccess.Write, FileShare.None)
                                                        Dim readbit As Integer
                                                        Dim _Length As Long = odczyt.Length
                                                        ' Folder copies read 1 MiB per pass, compared with 4
                                                        ' KiB for single files.
                                                        Dim _Buffer(1024 * 1024) As Byte

                                                        Do While odczyt.Position < _Length

                                                            If BackgroundWorker2.CancellationPending = True Then
                                                                e.Cancel = True

                                                                Exit Do
                                                            End If

                                                            BackgroundWorker2.ReportProgress(odczyt.Position / _Length * 100)


                                                            readbit = odczyt.Read(_Buffer, 0, 1024 * 1024)
                                                            zapis.Write(_Buffer, 0, readbit)

                                                        Loop

                                                        zapis.Flush()
                                                        zapis.Close()
                                                        odczyt.Close()
                                                        ' After a cancel, the partial file is deleted. Exit
                                                        ' For leaves only this folder's entry loop; the
                                                        ' folder loop, the While and the For w loop each
                                                        ' stop on their own cancel checks.
                                                        If e.Cancel = True Then
                                                            File.Delete(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna & "\" & fsi.Name)
                                                            Exit For
                                                        End If
                                                        ProgressBar3.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar3)
                                                        licznik_kopiowanie = licznik_kopiowanie + 1
                                                        setLabelTxt("Nadpisano (" + licznik_kopiowanie.ToString + "/" + folderSize.ToString + ")", Label6)

                                                    Else
                                                        ' A skipped file advances ProgressBar3 and the
                                                        ' counter just as a copied one does.
                                                        odczyt.Close()
                                                        ProgressBar3.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar3)
                                                        licznik_kopiowanie = licznik_kopiowanie + 1

                                                        setLabelTxt("Pominięto (" + licznik_kopiowanie.ToString + "/" + folderSize.ToString + ")", Label6)
                                                    End If

                                                Else
                                                    Dim zapis As New FileStream(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna & "\" & fsi.Name, FileMode.Create, FileAccess.Write, FileShare.None)


                                                    Dim readbit As Integer
                                                    Dim _Length As Long = odczyt.Length
                                                    Dim _Buffer(1024 * 1024) As Byte
                                                    Do While odczyt.Position < _Length

                                                        If BackgroundWorker2.CancellationPending = True Then
                                                            e.Cancel = True

                                                            Exit Do
                                                        End If

                                                        BackgroundWorker2.ReportProgress(odczyt.Position / _Length * 100)


                                                        readbit = odczyt.Read(_Buffer, 0, 1024 * 1024)
                                                        zapis.Write(_Buffer, 0, readbit)

                                                    Loop


                                                    zapis.Flush()
                                                    zapis.Close()
                                                    odczyt.Close()
                                                    If e.Cancel = True Then
                                                        File.Delete(list_folderowDoSkopiowania(w).Item2 & "\" & sciezkaWzgledna & "\" & fsi.Name)
                                                        Exit For
                                                    End If

                                                    ProgressBar3.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar3)

                                                    licznik_kopiowanie = licznik_kopiowanie + 1
                                                    setLabelTxt("Skopiowano (" + licznik_kopiowanie.ToString + "/" + folderSize.ToString + ")", Label6)

                                                End If

                                            Catch ex As Exception
                                                tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "kopiowanie nieudane sprawdź dziennik zdarzeń!", fsi.FullName))
                                                listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "--kopiowanie nieudane--" + ex.ToString)

                                            End Try
                                        Else
                                            ' Subfolders are not entered now but are queued for
                                            ' the next level.
                                            list2.Add(fsi.FullName)
                                        End If

                                    Next

                                Next

                                folders.Clear()

                                ' list2 becomes the next level; an empty list ends the While on
                                ' its next pass.
                                folders = list2
                            End If
                        End If

                    End While
                    ' A cancelled folder gets no success row and no overall step, and later
                    ' folders are not started.
                    If e.Cancel = True Then
                        Exit For
                    End If

                    tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "skopiowano folder", list_folderowDoSkopiowania(w).Item1))
                    ' The logged destination is the destination folder plus the top folder name.
                    listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_folderowDoSkopiowania(w).Item1 + vbTab + " skopiowano do" + vbTab + (list_folderowDoSkopiowania(w).Item2 & "\" & nazwa))
                    ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)

                Else
                    tupleNaForme1.Add(Tuple.Create(Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), "folder nie może być rzutowany sam na siebie", list_folderowDoSkopiowania(w).Item1))
                    listaZdarzen.Add(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbTab + list_folderowDoSkopiowania(w).Item1 + vbTab + " folder nie może być rzutowany sam na siebie.")
                    ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
                End If
            Next
            ' Clears the counter label once every queued folder has been handled.
            setLabelTxt("-", Label6)
        End If


    End Sub


    Private Sub BackgroundWorker2_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged

    End Sub

    ''' <summary>
    ''' Applies percentages only while raportProgress is True. SaveProgress may have left Maximum at
    ''' the archive's entry count, so a percentage above it raises and is dropped by the Try.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        If raportProgress = True Then
            Try
                ProgressBar2.Value = e.ProgressPercentage
            Catch ex As Exception
            End Try

        Else
            'does not raport progress
        End If


    End Sub

    ''' <summary>
    ''' Always chains into the folder copy, also after cancellation. A cancel of BackgroundWorker1
    ''' is then handed on, and BackgroundWorker2 checks its own flag.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' RunWorkerAsync clears a pending cancel, so CancelAsync has to come after the start for
        ' the cancel to reach the worker.
        BackgroundWorker2.RunWorkerAsync()
        If _cancel = True Then
            BackgroundWorker2.CancelAsync()
        End If
    End Sub



    ''' <summary>
    ''' Runs on the UI thread after the folder mirror, cancelled or not, and finishes the whole run.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted

        'zapis zdarzeń do dziennika
        Dim dziennik_nr As Integer = FreeFile()
        ' Append mode adds to the journal and creates the file if it is missing; the Pliki folder
        ' under the application directory has to exist.
        FileOpen(dziennik_nr, My.Application.Info.DirectoryPath & "\Pliki\dziennik.txt", OpenMode.Append)

        For i = 0 To listaZdarzen.Count - 1
            PrintLine(dziennik_nr, (listaZdarzen(i)).ToString)

        Next

        FileClose(dziennik_nr)

        'pokazywanie zdarzeń w keepie :)
        For i = 0 To tupleNaForme1.Count - 1
            ' Each result row becomes a ListViewItem: the time, then the message and the path as
            ' sub-items.
            Dim lvi As New ListViewItem(tupleNaForme1(i).Item1)
            lvi.SubItems.Add(tupleNaForme1(i).Item2)
            lvi.SubItems.Add(tupleNaForme1(i).Item3)
            Form1.ListView3.Items.Add(lvi)
        Next


        ' Example: 754 seconds is about 12.57 minutes, shown as 12.6 min.
        Dim czasWykonania As TimeSpan = Date.Now - startTime

        ' The final step reserved by the +1 in pasek_Load.
        ProgressBar1.Invoke(New addProgressInvoker(AddressOf addProgress), 1, ProgressBar1)
        If Form1.czasTrwania = True Then
            MsgBox("Tworzenie kopii zapasowej wykonane, tworzenie kopii trwało: " + (Math.Round(czasWykonania.TotalMinutes, 1)).ToString + " min.")
        End If

        ' Both forms close here, after both workers are done, which ends the run.
        Me.Close()
        blackscreen.Close()

    End Sub


    ''' <summary>
    ''' DotNetZip save callback, raised on the worker thread during zip1.Save, so each control
    ''' update is invoked on the UI thread.
    ''' </summary>
    Public Sub SaveProgress(ByVal sender As Object, ByVal e As SaveProgressEventArgs)

        If e.EventType = ZipProgressEventType.Saving_AfterCompileSelfExtractor Then

        ElseIf e.EventType = ZipProgressEventType.Saving_BeforeWriteEntry Then
            ' Before each entry, the bar and label show the entry about to be written.
            ' EntriesSaved counts finished entries, so 2 saved out of 10 shows 3/10.
            ProgressBar2.Invoke(Sub()
                                    ProgressBar2.Maximum = e.EntriesTotal
                                End Sub)

            ProgressBar2.Invoke(Sub()
                                    ProgressBar2.Value = e.EntriesSaved + 1
                                End Sub)

            Label5.Invoke(Sub()
                              Label5.Text = "Zapisywanie:  (" + (e.EntriesSaved + 1).ToString + "/" + e.EntriesTotal.ToString + ")"
                          End Sub)

            setLabelTxt2("-", Label6)


            ' Label4 shows the archive's file name after the target folder of the last packed
            ' item.
            Dim splited() As String = e.ArchiveName.Split("\")
            Dim path As String = splited(splited.Count - 1)

            Label4.Invoke(Sub()
                              Label4.Text = "do: " + target + "\" + path
                          End Sub)

            ' The text after the last forward slash, the zip path separator, is shown as the
            ' current name.
            Dim splited2() As String = e.CurrentEntry.ToString.Split("/")
            Dim path2 As String = splited2(splited2.Count - 1)


            Label3.Invoke(Sub()
                              Label3.Text = "Kompresowanie pliku/folderu: " + path2
                          End Sub)


        ElseIf e.EventType = ZipProgressEventType.Saving_EntryBytesRead Then


            ' Byte progress of the current entry as a percentage: 5 MB read of 20 MB sets 25.
            ProgressBar3.Invoke(Sub()
                                    ProgressBar3.Value = e.BytesTransferred * 100 / e.TotalBytesToTransfer
                                End Sub)


        ElseIf e.EventType = ZipProgressEventType.Saving_Completed Then

        End If

    End Sub


    ''' <summary>
    ''' Resets a bar to empty and sets its new maximum on the UI thread; used for each mirrored
    ''' folder with its file count.
    ''' </summary>
    Private Sub UstawProgressbar(ByVal val As Integer, ByVal progressba As ProgressBar)
        If progressba.InvokeRequired Then
            progressba.Invoke(New UstawProgressbarInvoker(AddressOf UstawProgressbar), val, progressba)
        Else
            progressba.Value = 0
            progressba.Maximum = val
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Minimizes blackscreen only; this form and the work carry on.
        blackscreen.WindowState = FormWindowState.Minimized

    End Sub


    Private Sub IsFileOpen(ByVal file As FileInfo)
        Dim stream As FileStream = Nothing

        Try
            stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            stream.Close()
        Catch ex As Exception
            If TypeOf ex Is IOException AndAlso IsFileLocked(ex) Then
            End If
        End Try

    End Sub

    Private Shared Function IsFileLocked(ByVal exception As Exception) As Boolean
        ' Keeps the low 16 bits of the HRESULT, the Win32 error-code part, and compares them with
        ' 32 and 33.
        Dim errorCode As Integer = Marshal.GetHRForException(exception) And ((1 << 16) - 1)
        Return errorCode = 32 OrElse errorCode = 33
    End Function

    ''' <summary>
    ''' True only for an existing file that cannot be opened for exclusive read/write. Any exception
    ''' counts, and a missing file gives False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean

        FileInUse = False
        If System.IO.File.Exists(sFile) = True Then
            Try
                Using F As New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
            Catch
                FileInUse = True
            End Try
        End If

    End Function
    ''' <summary>
    ''' Delegate types matching the helpers, so Control.Invoke can call them with their arguments.
    ''' </summary>
    Private Delegate Sub setLabelTxtInvoker(ByVal text As String, ByVal lbl As Label)
    Private Delegate Sub setLabelTxtInvoker2(ByVal text As String, ByVal lbl As Label)


    Private Delegate Sub addProgressInvoker(ByVal val As Integer, ByVal progressba As ProgressBar)
    Private Delegate Sub UstawProgressbarInvoker(ByVal val As Integer, ByVal progressba As ProgressBar)


End Class
