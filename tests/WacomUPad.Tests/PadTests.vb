Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Wacom_UPad
Imports Xunit

' The program's state is global (modglobal, log.txt and wacom.ini beside the program), so all tests
' stand in this one class and run one after the other.
Public Class PadTests
    ' Pfad as IniDatei_lesen makes it: the folder with a "\" added. The stand-in pad lives in the
    ' same folder (WGSSSTU_DIR), its files without the "\".
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
    ''' <summary>
    ''' The program reads wacom.ini from beside itself, not from the test folder. The constructor
    ''' writes four lines to it: the folder, the start time, the confirmation time and the pad
    ''' number, which is the order IniDatei_lesen and Speichern use.
    ''' </summary>
    Private ReadOnly ini As String = Application.StartupPath & "\wacom.ini"

    ' One UI thread for all tests, as the program has: under Mono, WinForms posts the pad's events
    ' to the thread that made the first control.
    Private Shared ReadOnly ui As Control = StartUi()
    ''' <summary>
    ''' Sixty seconds. This bounds the UI thread's start, each OnUi call and the command-line run,
    ''' so a stuck dialog or process fails its test instead of hanging the whole run.
    ''' </summary>
    Private Const Wait As Integer = 60000

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own random folder. The
    ''' globals are set directly as well as through wacom.ini, so tests that never read the ini
    ''' still start from the same state with no request pending.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(dir)
        ' The pad library reads pads.txt and pen.txt from this folder and writes screen.png there.
        ' Because the variable is set on this process, the program started by
        ' CommandLine_SignsOnceAndEnds inherits it.
        Environment.SetEnvironmentVariable("WGSSSTU_DIR", dir)
        File.WriteAllLines(ini, {dir, "10", "1", "1"})
        ' dir already ends in "/", so Pfad looks like "/tmp/x/\". Request and result files are
        ' built from Pfad, and the pad's files from dir.
        Pfad = dir & "\"
        Startzeit = 10
        Bestätigungszeit = 1
        PadNr = 1
        flagpadaktiv = False
    End Sub

    ''' <summary>
    ''' Runs once, from the shared field's initialiser. It builds a control on a new STA thread and
    ''' then runs a message loop there with no form, so the loop lasts until the test process ends.
    ''' </summary>
    Private Shared Function StartUi() As Control
        Dim invoker As Control = Nothing
        Dim failure As Exception = Nothing
        Dim ready As New ManualResetEvent(False)
        Dim thread As New Thread(Sub()
                                     Try
                                         invoker = New Control()
                                         invoker.CreateControl()
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                     ' Set on both success and failure, so the waiting thread
                                     ' learns of a failure at once instead of after the full
                                     ' minute. After a failure the thread skips the loop and ends.
                                     ready.Set()
                                     If failure Is Nothing Then Application.Run()
                                 End Sub)
        ' A background thread, so the endless message loop never keeps the test process alive.
        thread.IsBackground = True
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not ready.WaitOne(Wait) Then Throw New TimeoutException("UI thread did not start")
        ' Rethrows the UI thread's exception on the calling thread, keeping its original stack
        ' trace.
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        Return invoker
    End Function

    ''' <summary>Runs body on the UI thread (My.Forms' instances belong to it); closes each message
    ''' box that comes up and returns their texts.</summary>
    Private Function OnUi(body As Action) As List(Of String)
        Dim boxes As New List(Of String)
        Dim failure As Exception = Nothing
        ' Everything posted here runs in order on the one UI thread. That thread owns My.Forms'
        ' instances and receives the pad's posted events.
        Dim done As IAsyncResult = ui.BeginInvoke(New MethodInvoker(Sub()
                                        ' This WinForms timer ticks on the UI thread. Its ticks
                                        ' only get through while body pumps messages, as a modal
                                        ' dialog does.
                                        Dim closer As New Windows.Forms.Timer With {.Interval = 100}
                                        AddHandler closer.Tick, Sub()
                                                                    ' The list is copied first because closing a form
                                                                    ' changes Application.OpenForms during the loop.
                                                                    ' Only forms with a private msgbox_text field count
                                                                    ' as message boxes; other windows are left open.
                                                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                                                        Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                                        If text IsNot Nothing Then
                                                                            boxes.Add(CStr(text.GetValue(f)))
                                                                            f.Close()
                                                                        End If
                                                                    Next
                                                                End Sub
                                        closer.Start()
                                        Try
                                            body()
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                        ' Disposing the timer stops further ticks, so no box is
                                        ' closed or recorded after body returns.
                                        closer.Dispose()
                                    End Sub))
        ' A window that no test closes would block the UI thread: fail instead of hanging the run.
        If Not done.AsyncWaitHandle.WaitOne(Wait) Then Throw New TimeoutException("UI thread blocked")
        ' The failure is captured on the UI thread and rethrown here, so an assertion inside body
        ' fails the test. boxes is safe to read now because the wait above means body has
        ' finished.
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        Return boxes
    End Function

    ''' <summary>Two strokes with the pen hovering between them; the first and last samples lie
    ''' within the bounds of the others, which GetSigImage measures.</summary>
    Private Sub WritePen()
        ' Pen samples are "x y sw" in tablet units, with sw 1 while the pen touches. This opening
        ' sample repeats the first sample of the stroke that follows.
        Dim lines As New List(Of String) From {"2000 2000 1"}
        For i As Integer = 0 To 40
            ' The first stroke runs diagonally from (2000, 2000) to (6000, 3000): 41 samples, x in
            ' steps of 100 and y in steps of 25.
            lines.Add($"{2000 + i * 100} {2000 + i * 25} 1")
        Next
        ' The pen lifts at the end of the first stroke, then hovers to the start of the second.
        lines.AddRange({"6000 3000 0", "4000 1500 0"})
        For i As Integer = 0 To 30
            ' The second stroke is vertical at x 4000, from y 1500 to 4500. The ink spans 4000 by
            ' 3000 units, so the height is the limiting extent when fitting onto 800 by 480.
            lines.Add($"4000 {1500 + i * 100} 1")
        Next
        lines.Add("4000 4500 0")
        File.WriteAllLines(dir & "pen.txt", lines)
    End Sub

    ''' <summary>
    ''' Pixels with brightness under 0.9 count as ink. The result is the smallest rectangle holding
    ''' them all; the +1 makes a single pixel 1 wide. With no ink, the width and height come out
    ''' negative, for example -800 on an 800-pixel-wide image.
    ''' </summary>
    Private Shared Function InkBounds(bmp As Bitmap) As Rectangle
        Dim left As Integer = bmp.Width, top As Integer = bmp.Height, right As Integer = -1, bottom As Integer = -1
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.9 Then
                    left = Math.Min(left, x) : right = Math.Max(right, x)
                    top = Math.Min(top, y) : bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        Return Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
    End Function

    ''' <summary>The texts of log.txt in the folder given, newest first.</summary>
    Private Shared Function LogTexts(Optional folder As String = Nothing) As String()
        ' Each log line is "time ; text", and only the part between the first and second ";" is
        ' kept. Every line must contain a ";", or the indexing throws.
        Dim lines As String() = File.ReadAllLines(If(folder, Application.StartupPath) & "\log.txt")
        Return lines.Select(Function(l) l.Split(";"c)(1).Trim()).ToArray()
    End Function

    <Fact>
    Public Sub IniDatei_lesen_ReadsPathTimesAndPad()
        ' These values differ from the constructor's, so the test shows they were actually read
        ' from the file.
        File.WriteAllLines(ini, {dir, "7", "3", "2"})
        OnUi(Sub()
                 Dim upad As frmUpad = Wacom_UPad.My.Forms.frmUpad
                 upad.IniDatei_lesen()
                 ' The path gains the trailing "\" on reading.
                 Assert.Equal(dir & "\", Pfad)
                 Assert.Equal({7, 3, 2}, {Startzeit, Bestätigungszeit, PadNr})
                 Assert.Equal({dir & "\", "7", "3", "2"}, {upad.TxtPfad.Text, upad.TxtStart.Text, upad.TxtBestätigungszeit.Text, upad.TxtPadNr.Text})
             End Sub)
    End Sub

    <Fact>
    Public Sub Speichern_WritesFieldsAndReadsThemBack()
        OnUi(Sub()
                 Dim upad As frmUpad = Wacom_UPad.My.Forms.frmUpad
                 upad.Show()
                 upad.TxtPfad.Text = dir & "\"
                 upad.TxtStart.Text = "4"
                 upad.TxtBestätigungszeit.Text = "2"
                 upad.TxtPadNr.Text = "1"
                 ' Saving must update the globals as well as the ini file, and must write the path
                 ' exactly as typed.
                 upad.ButSpeichern.PerformClick()
                 upad.Close()
             End Sub)
        Assert.Equal({dir & "\", "4", "2", "1"}, File.ReadAllLines(ini))
        Assert.Equal({4, 2}, {Startzeit, Bestätigungszeit})
    End Sub

    <Fact>
    Public Sub Request_GivesSignatureBitmap()
        WritePen()
        File.WriteAllLines(Pfad & "unterschrift.txt", {"Bitte unterschreiben", "Max Muster"})
        Dim screen As Bitmap = Nothing
        Dim boxes As List(Of String) = OnUi(Sub()
                                                Dim peek As New Windows.Forms.Timer With {.Interval = 100}
                                                AddHandler peek.Tick, Sub()
                                                                          ' Polls every 100 ms and keeps only the first image
                                                                          ' seen. The bytes are read into memory so the Bitmap
                                                                          ' does not hold the file open while the pad writes
                                                                          ' it again.
                                                                          If screen Is Nothing AndAlso File.Exists(dir & "screen.png") Then screen = New Bitmap(New MemoryStream(File.ReadAllBytes(dir & "screen.png")))
                                                                      End Sub
                                                peek.Start()
                                                Wacom_UPad.My.Forms.frmUpad.Unterschrift_starten()
                                                peek.Dispose()
                                            End Sub)
        Assert.Empty(boxes)
        Assert.False(File.Exists(Pfad & "unterschrift.txt"))
        Assert.False(flagpadaktiv)
        ' Newest first, so the log shows the request being detected, then the bitmap, then the
        ' form closing.
        Assert.Equal({"Signature Form closed", "Bitmap erstellt", "Unterschrift txt erkannt"}, LogTexts().Take(3))

        ' The pad showed both text lines at the top, and nothing below them.
        Dim text As Rectangle = InkBounds(screen)
        ' On the 480-pixel-high screen, both text lines must lie within the top band.
        Assert.InRange(text.Top, 1, 60)
        Assert.InRange(text.Bottom, 80, 200)

        ' The larger extent (the height here) fills 92% of the bitmap, centred.
        Using u As New Bitmap(Pfad & "u.bmp")
            Dim ink As Rectangle = InkBounds(u)
            Assert.Equal(New Size(800, 480), u.Size)
            ' 92% of 480 is about 442 pixels. At the ink's 4:3 ratio that gives about 589 pixels
            ' of width, 0.74 of 800.
            Assert.InRange(ink.Height / 480, 0.9, 0.94)
            Assert.InRange(ink.Width / 800, 0.5, 0.9)
            ' The ink's centre must lie within five pixels of the bitmap's centre, (400, 240).
            Assert.InRange(ink.Left + ink.Width / 2, 395, 405)
            Assert.InRange(ink.Top + ink.Height / 2, 235, 245)
        End Using
    End Sub

    <Fact>
    Public Sub NoPenWithinStartzeit_Cancels()
        ' No pen.txt exists in the fresh folder, so the pen never touches. A short start time ends
        ' the wait quickly.
        Startzeit = 1
        File.WriteAllLines(Pfad & "unterschrift.txt", {"Bitte"})
        OnUi(Sub() Wacom_UPad.My.Forms.frmUpad.Unterschrift_starten())
        Assert.True(File.Exists(Pfad & "abbruch.war"))
        Assert.False(File.Exists(Pfad & "u.bmp"))
        Assert.Contains("Nichts geschrieben", LogTexts())
        Assert.False(flagpadaktiv)
    End Sub

    <Fact>
    Public Sub TapTooShortForImage_Cancels()
        ' A single touch and lift at one point: ink with no extent. Making the image then fails,
        ' which shows up as one "Exception: " box and a cancelled request.
        File.WriteAllLines(dir & "pen.txt", {"3000 3000 1", "3000 3000 0"})
        File.WriteAllLines(Pfad & "unterschrift.txt", {"Bitte"})
        Dim boxes As List(Of String) = OnUi(Sub() Wacom_UPad.My.Forms.frmUpad.Unterschrift_starten())
        Assert.StartsWith("Exception: ", Assert.Single(boxes))
        Assert.True(File.Exists(Pfad & "abbruch.war"))
        Assert.False(File.Exists(Pfad & "u.bmp"))
        Assert.Equal({"Nichts geschrieben", "Signature Form closed"}, LogTexts().Take(2))
        Assert.False(flagpadaktiv)
    End Sub

    <Fact>
    Public Sub AbortFile_Cancels()
        File.WriteAllLines(Pfad & "unterschrift.txt", {"Bitte"})
        ' An empty abort.txt is enough to cancel, and the program consumes it.
        File.WriteAllText(Pfad & "abort.txt", "")
        OnUi(Sub() Wacom_UPad.My.Forms.frmUpad.Unterschrift_starten())
        Assert.False(File.Exists(Pfad & "abort.txt"))
        Assert.True(File.Exists(Pfad & "abbruch.war"))
        Assert.Contains("Abbruch erzeugt", LogTexts())
        Assert.False(flagpadaktiv)
    End Sub

    <Fact>
    Public Sub CommandLine_SignsOnceAndEnds()
        WritePen()
        ' The program beside the tests, not xunit's shadow copy, which lacks its config file.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WacomUPad.exe")
        ' The arguments are the folder, the start time, the confirmation time and the request
        ' text, in that order.
        Dim start As New ProcessStartInfo("mono", $"""{exe}"" ""{dir}"" 10 1 ""Bitte unterschreiben""") With {.UseShellExecute = False}
        Using program As Process = Process.Start(start)
            Dim ended As Boolean = program.WaitForExit(Wait)
            ' Kill before asserting, so a hung program does not outlive the test.
            If Not ended Then program.Kill()
            Assert.True(ended)
            Assert.Equal(0, program.ExitCode)
        End Using
        Assert.True(File.Exists(dir & "\u.bmp"))
        ' This log lies beside the started program, separate from the one LogTexts reads by
        ' default.
        Assert.Equal({"Programm geschlossen", "Programm gestartet", "Signature Form closed", "Bitmap erstellt"}, LogTexts(Path.GetDirectoryName(exe)).Take(4))
    End Sub

    <Fact>
    Public Sub PadTesten_DropsDefaultRequest()
        File.Delete(Application.StartupPath & "\unterschrift.txt")
        OnUi(Sub()
                 Dim upad As frmUpad = Wacom_UPad.My.Forms.frmUpad
                 upad.Show()
                 upad.ButTest.PerformClick()
                 upad.Close()
             End Sub)
        ' With no request beside the program, the test button writes a default three-line request
        ' into Pfad.
        Assert.Equal({"Bitte unterschreiben", "Bitte unterschreiben1", "Bitte unterschreiben2"}, File.ReadAllLines(Pfad & "unterschrift.txt"))
    End Sub

    <Fact>
    Public Sub Add_log_NewestFirstDropsOldKeepsSameSecond()
        ' The entries seeded here are one 8 days old, one 6 days old, one line with no separator
        ' and one whose time does not parse. Only the 6-day entry may survive, and three calls
        ' made within the same second must all be kept.
        File.WriteAllLines(Application.StartupPath & "\log.txt", {Now.AddDays(-8) & " ; alt", Now.AddDays(-6) & " ; vorige Woche", "ohne Trenner", "gestern ; keine Zeit"})
        Add_log("eins")
        Add_log("zwei")
        Add_log("drei")
        Assert.Equal({"drei", "zwei", "eins", "vorige Woche"}, LogTexts())
    End Sub

    <Fact>
    Public Sub PadMissing_NoDialogUntilPadFound()
        ' "0" makes the pad's device list empty, so pad number 1 cannot be found.
        File.WriteAllText(dir & "pads.txt", "0")
        Dim buttonShown As Boolean
        Dim boxes As List(Of String) = OnUi(Sub()
                                                Dim upad As frmUpad = Wacom_UPad.My.Forms.frmUpad
                                                upad.Show()
                                                buttonShown = upad.ButSuchen.Visible
                                                File.WriteAllLines(Pfad & "unterschrift.txt", {"Bitte"})
                                                upad.Unterschrift_starten()
                                                ' The pad comes back before the search button is
                                                ' clicked, so the search finds it and hides the
                                                ' button.
                                                File.WriteAllText(dir & "pads.txt", "1")
                                                upad.ButSuchen.PerformClick()
                                                Assert.False(upad.ButSuchen.Visible)
                                                upad.Close()
                                            End Sub)
        Assert.True(buttonShown)
        ' Two boxes report the missing pad before the search reports it found. The request is
        ' dropped and the pad's display is never written.
        Assert.Equal({"Pad Nummer 1 nicht gefunden", "Pad Nummer 1 nicht gefunden", "UPad gefunden"}, boxes)
        Assert.False(File.Exists(Pfad & "unterschrift.txt"))
        Assert.False(File.Exists(dir & "screen.png"))
        Assert.False(flagpadaktiv)
    End Sub

    <Fact>
    Public Sub PenLineNoSample_ClosesDialog()
        ' "kaputt" is not three integers, so the pad raises its report-exception event. That
        ' exception's getException throws an InvalidDataException quoting the line, which the
        ' dialog shows as a single "Error: " box before closing.
        File.WriteAllLines(dir & "pen.txt", {"3000 3000 1", "kaputt"})
        File.WriteAllLines(Pfad & "unterschrift.txt", {"Bitte"})
        Dim boxes As List(Of String) = OnUi(Sub() Wacom_UPad.My.Forms.frmUpad.Unterschrift_starten())
        Assert.Equal("Error: pen.txt: keine Stiftprobe: ""kaputt""", Assert.Single(boxes))
        Assert.Equal("Signature Form closed", LogTexts()(0))
        Assert.False(flagpadaktiv)
    End Sub
End Class
