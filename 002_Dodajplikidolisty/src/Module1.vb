' Collects file and folder paths given on the command line into one shared grid window, using a
' named messaging channel so that a single process owns the window. A process started while
' another copy runs forwards its arguments over the "Vm-backup" channel and exits. The first copy
' registers a listener on that channel, sends its own arguments through it, and runs a message
' loop. Each received path is checked on disk and added as a row to the Dodawanieplikow form,
' which is shown for the first path. A timer ticks every five seconds and ends the application
' once retriesLeft is no longer positive.
Imports TheCodeKing.Net.Messaging
Imports Microsoft
Imports System.Security.Principal
Imports System.Timers
Module Module1

    ''' <summary>
    ''' Receives messages on the "Vm-backup" channel; it is created only in the first running copy,
    ''' after the single-instance check.
    ''' </summary>
    Private listener As XDListener
    ''' <summary>
    ''' Sender used in both roles: forwarding copies push their arguments with it, and the first
    ''' copy routes its own arguments through the same channel.
    ''' </summary>
    Private broadcast As IXDBroadcast
    Private WithEvents MainTimer As New System.Timers.Timer
    Dim procesy() As Diagnostics.Process
    Const SW_HIDE As Integer = 0
    Private Declare Auto Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Auto Function GetConsoleWindow Lib "kernel32.dll" () As IntPtr
    ''' <summary>
    ''' Counts processes named "Vm-backup(Antena)" and keeps them in procesy; a copy running under
    ''' that name counts itself, so two matches return True and one returns False.
    ''' </summary>
    Private Function CheckIfRunning() As Boolean
        procesy = Process.GetProcessesByName("Vm-backup(Antena)")
        If procesy.Count > 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Dodawanieplikow As New Dodawanieplikow
    Private retriesLeft As Integer = 10
    Sub Main(ByVal args As String())
        ' Hides the console window at startup; SW_HIDE is the ShowWindow command that hides a
        ' window.
        Dim mp As IntPtr = GetConsoleWindow()
        ShowWindow(mp, SW_HIDE)
        Console.WriteLine(Diagnostics.Process.GetCurrentProcess.ProcessName)
        broadcast = XDBroadcast.CreateBroadcast(XDTransportMode.WindowsMessaging, True)
        ' Another instance already listens: it shows the paths, and this one ends.
        If CheckIfRunning() Then
            For Each arg As String In args
                broadcast.SendToChannel("Vm-backup", arg)
            Next
            Return
        End If
        ' Closing the window ends the program; the next menu click starts a new listener.
        AddHandler Dodawanieplikow.FormClosed, Sub() Application.Exit()
        listener = New XDListener()
        listener.RegisterChannel("Vm-backup")
        AddHandler listener.MessageReceived, New XDListener.XDMessageHandler(AddressOf listener_MessageReceived)
        ' The handler recognises this exact text and only prints it, so the string here and in
        ' listener_MessageReceived must stay identical.
        broadcast.SendToChannel("Vm-backup", "Zarejestrowano kanał Vm-backup")
        ' Own arguments go through the channel rather than straight into the grid, so they pass
        ' the same file and folder checks as paths forwarded from other copies.
        For Each arg As String In args
            broadcast.SendToChannel("Vm-backup", arg)
        Next
        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim principal As New WindowsPrincipal(identity)
        ' The elevation result is only printed and changes nothing else here.
        Dim IsElevated As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)
        If IsElevated = False Then
            Console.WriteLine("Program bez praw administratora")
        Else
            Console.WriteLine("Program z prawami administratora")
        End If
        MainTimer.Interval = 5000
        MainTimer.Start()
        ' Runs a message loop with no main form, which keeps the process alive for the listener
        ' and the form until Application.Exit is called.
        Application.Run()
    End Sub
    Private Sub listener_MessageReceived(ByVal sender As Object, ByVal e As XDMessageEventArgs)
        If e.DataGram.Message <> "Zarejestrowano kanał Vm-backup" Then
            Console.WriteLine(e.DataGram.Message)
            ' If the form is not open yet, it is shown on top and the path fills row 0; otherwise
            ' the path is appended below the existing rows.
            If Not Windows.Forms.Application.OpenForms().OfType(Of Dodawanieplikow).Any() Then
                Windows.Forms.Application.EnableVisualStyles()
                Dodawanieplikow.Show()
                Dodawanieplikow.TopMost = True
                Dodawanieplikow.BringToFront()
                ' Files get True in cells 0 and 2 and the path in cell 1; folders get the same
                ' plus a light cyan background across cells 0 to 3; a path that is neither is only
                ' printed.
                If System.IO.File.Exists(e.DataGram.Message) Then
                    Dodawanieplikow.DataGridView1.Rows.Add()
                    Dodawanieplikow.DataGridView1.Rows(0).Cells(0).Value = True
                    Dodawanieplikow.DataGridView1.Rows(0).Cells(1).Value = e.DataGram.Message
                    Dodawanieplikow.DataGridView1.Rows(0).Cells(2).Value = True
                Else
                    If System.IO.Directory.Exists(e.DataGram.Message) Then
                        Dodawanieplikow.DataGridView1.Rows.Add()
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(0).Value = True
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(1).Value = e.DataGram.Message
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(2).Value = True
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(0).Style.BackColor = Color.FromArgb(192, 255, 255)
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(1).Style.BackColor = Color.FromArgb(192, 255, 255)
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(2).Style.BackColor = Color.FromArgb(192, 255, 255)
                        Dodawanieplikow.DataGridView1.Rows(0).Cells(3).Style.BackColor = Color.FromArgb(192, 255, 255)
                    End If
                End If
            Else
                If System.IO.File.Exists(e.DataGram.Message) Then
                    Dodawanieplikow.DataGridView1.Rows.Add()
                    ' Rows.Count - 1 addresses the row just added; for example, with two rows
                    ' present, Add makes three and index 2 is filled.
                    Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(0).Value = True
                    Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(1).Value = e.DataGram.Message
                    Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(2).Value = True
                Else
                    If System.IO.Directory.Exists(e.DataGram.Message) Then
                        Dodawanieplikow.DataGridView1.Rows.Add()
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(0).Value = True
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(1).Value = e.DataGram.Message
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(2).Value = True
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(0).Style.BackColor = Color.FromArgb(192, 255, 255)
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(1).Style.BackColor = Color.FromArgb(192, 255, 255)
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(2).Style.BackColor = Color.FromArgb(192, 255, 255)
                        Dodawanieplikow.DataGridView1.Rows(Dodawanieplikow.DataGridView1.Rows.Count - 1).Cells(3).Style.BackColor = Color.FromArgb(192, 255, 255)
                    End If
                End If
            End If
            Dodawanieplikow.Button1.Focus()
            Dodawanieplikow.Button1.Select()
        Else
            Console.WriteLine(e.DataGram.Message)
        End If

    End Sub

    ''' <summary>
    ''' While retriesLeft is positive, each five-second tick does nothing; at zero or below it ends
    ''' the message loop started in Main.
    ''' </summary>
    Private Sub MainTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MainTimer.Elapsed
        If retriesLeft > 0 Then
        Else
            'End your application here
            Application.Exit()
        End If

    End Sub
End Module
