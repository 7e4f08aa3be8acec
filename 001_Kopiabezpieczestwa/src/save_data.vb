''' <summary>
''' Builds one backup text file from six files in the application's Pliki folder, copying them line
''' by line in a fixed order: kalendarz.cfg, foldery_do_kopii.cfg, foldery.cfg, pliki.cfg,
''' pliki_do_kopii.cfg and dziennik.txt. A marker line of asterisks follows each of the first five
''' files, so the sections can be told apart. Each source file is read through the legacy
''' file-number I/O, and the number is kept in a class field.
''' </summary>
Public Class save_data


    ''' <summary>
    ''' Reused for each source file: every block takes a fresh number from FreeFile and closes that
    ''' file before the next block opens another.
    ''' </summary>
    Private FileNum As Integer  'Utworzenie zmiennej dla funkcji Input

    Public Sub wykonajKopie(ByVal filename As String)
        'settings save
        Dim sw As New System.IO.StreamWriter(filename, False)

        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\Pliki\kalendarz.cfg") Then
            FileNum = FreeFile()
            FileOpen(FileNum, My.Application.Info.DirectoryPath + "\Pliki\kalendarz.cfg", OpenMode.Input)
            ' Each line is written back followed by Environment.NewLine, so a last line without a
            ' line break gains one, and an empty source adds nothing before its marker.
            Do Until EOF(FileNum)
                sw.Write(LineInput(FileNum))
                sw.Write(Environment.NewLine)
            Loop
            FileClose(FileNum)
        Else
            ' A missing source ends the whole backup: the writer is disposed, the output keeps
            ' only the sections written so far, and no success message is shown.
            MsgBox("Nie udało się utworzyć kopii 'kalendarz.cfg'.")
            sw.Dispose()
            Return
        End If

        ' Separator after the kalendarz.cfg content; it is the only marker without a trailing
        ' number, and the next four end in 2 to 5.
        sw.Write("*********************************")
        sw.Write(Environment.NewLine)

        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\Pliki\foldery_do_kopii.cfg") Then
            FileNum = FreeFile()
            FileOpen(FileNum, My.Application.Info.DirectoryPath + "\Pliki\foldery_do_kopii.cfg", OpenMode.Input)
            Do Until EOF(FileNum)
                sw.Write(LineInput(FileNum))
                sw.Write(Environment.NewLine)
            Loop
            FileClose(FileNum)
        Else
            MsgBox("Nie udało się utworzyć kopii 'foldery_do_kopii.cfg'.")
            sw.Dispose()
            Return
        End If

        sw.Write("*********************************2")
        sw.Write(Environment.NewLine)

        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\Pliki\foldery.cfg") Then
            FileNum = FreeFile()
            FileOpen(FileNum, My.Application.Info.DirectoryPath + "\Pliki\foldery.cfg", OpenMode.Input)
            Do Until EOF(FileNum)
                sw.Write(LineInput(FileNum))
                sw.Write(Environment.NewLine)
            Loop
            FileClose(FileNum)
        Else
            MsgBox("Nie udało się utworzyć kopii 'foldery.cfg'.")
            sw.Dispose()
            Return
        End If

        sw.Write("*********************************3")
        sw.Write(Environment.NewLine)

        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\Pliki\pliki.cfg") Then
            FileNum = FreeFile()
            FileOpen(FileNum, My.Application.Info.DirectoryPath + "\Pliki\pliki.cfg", OpenMode.Input)
            Do Until EOF(FileNum)
                sw.Write(LineInput(FileNum))
                sw.Write(Environment.NewLine)
            Loop
            FileClose(FileNum)
        Else
            MsgBox("Nie udało się utworzyć kopii 'pliki.cfg'.")
            sw.Dispose()
            Return
        End If

        sw.Write("*********************************4")
        sw.Write(Environment.NewLine)

        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\Pliki\pliki_do_kopii.cfg") Then
            FileNum = FreeFile()
            FileOpen(FileNum, My.Application.Info.DirectoryPath + "\Pliki\pliki_do_kopii.cfg", OpenMode.Input)
            Do Until EOF(FileNum)
                sw.Write(LineInput(FileNum))
                sw.Write(Environment.NewLine)
            Loop
            FileClose(FileNum)
        Else
            MsgBox("Nie udało się utworzyć kopii 'pliki_do_kopii.cfg'.")
            sw.Dispose()
            Return
        End If

        sw.Write("*********************************5")
        sw.Write(Environment.NewLine)

        ' Last section; no marker follows it, so the journal content runs to the end of the backup
        ' file.
        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\Pliki\dziennik.txt") Then
            FileNum = FreeFile()
            FileOpen(FileNum, My.Application.Info.DirectoryPath + "\Pliki\dziennik.txt", OpenMode.Input)
            Do Until EOF(FileNum)
                sw.Write(LineInput(FileNum))
                sw.Write(Environment.NewLine)
            Loop
            FileClose(FileNum)
        Else
            MsgBox("Nie udało się utworzyć kopii 'dziennik.txt'.")
            sw.Dispose()
            Return
        End If

        ' Closing flushes the buffered text to disk; the success message appears only when all six
        ' files were found.
        sw.Close()
        MsgBox("Plik bak utworzony pomyślnie.")
    End Sub

End Class
