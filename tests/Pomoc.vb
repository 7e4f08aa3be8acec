''' <summary>
''' What the tests of both programs share: the program folder's Pliki, a folder of test data, and
''' a message pump, since the forms run on the test's own thread.
''' </summary>
Public MustInherit Class Pomoc
    Implements IDisposable

    Protected ReadOnly pliki As String = Path.Combine(Path.GetDirectoryName(GetType(Kopia_bezpieczeństwa.Form1).Assembly.Location), "Pliki")
    Protected ReadOnly dane As String = Path.Combine(Path.GetTempPath(), "kopia-" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(dane)
        For Each lista In {"pliki.cfg", "foldery.cfg", "pliki_do_kopii.cfg", "foldery_do_kopii.cfg"}
            File.WriteAllText(Path.Combine(pliki, lista), "")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dane, True)
    End Sub

    ''' <summary>
    ''' List lines hold paths with backslashes, as the programs write them.
    ''' </summary>
    Protected Shared Function ws(ByVal sciezka As String) As String
        Return sciezka.Replace("/", "\")
    End Function

    Protected Shared Sub czekaj(ByVal warunek As Func(Of Boolean))
        Dim koniec As Date = Date.Now.AddSeconds(30)
        While Not warunek() AndAlso Date.Now < koniec
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(warunek())
    End Sub
End Class
