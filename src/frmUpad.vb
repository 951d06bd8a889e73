' Runs as a mostly minimized controller that opens a signature dialog on a USB signature pad. It
' can run once from command-line arguments, or repeatedly whenever a request file appears in a
' watched folder. Settings come from the command line or from wacom.ini in the program folder, and
' they land in shared fields that the polling timer and both start routines read. Before each
' dialog the request file and earlier result files are deleted. The flagpadaktiv field gates
' polling so that only one request is taken at a time.
Imports System.IO

Public Class frmUpad

    Public Enum eActionState
        DoNothing
        DoActivate
        DoClose
        DoKill
    End Enum

    Private Sub frmUpad_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Add_log("Programm geschlossen")
    End Sub

    Private Sub frmUpad_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ButSuchen.Visible = False
            Me.WindowState = FormWindowState.Minimized

            Dim args As String() = System.Environment.GetCommandLineArgs()

            Dim texte As New List(Of String)


            ' GetCommandLineArgs puts the program path at index 0, so this counts only the real
            ' arguments. Three to six arguments supply the path, start time and confirmation time
            ' directly and leave the polling timer off. Any other count falls back to the ini file
            ' and starts polling. This branch does not set PadNr.
            Select Case args.Length - 1
                Case 0, 1, 2                        'weniger als 3 kommandozeilen argumente
                    IniDatei_lesen()
                    TimerTxtDatei.Start()

                Case 3, 4, 5, 6   '3 bis 6 kommandozeilen argumente

                    Pfad = args(1)
                    If Pfad.EndsWith("\") = False Then Pfad = Pfad & "\" 'feststellen ob letzter char schon ein slash ist
                    Startzeit = args(2)
                    Bestätigungszeit = args(3)
                    TxtPfad.Text = Pfad
                    TxtStart.Text = Startzeit.ToString
                    TxtBestätigungszeit.Text = Bestätigungszeit.ToString

                Case Else           'mehr als 6 argumente

                    IniDatei_lesen()
                    TimerTxtDatei.Start()
            End Select


            'Texte aus der Kommandozeile
            Select Case args.Length - 4
                ' args.Length - 4 is the number of text arguments after the first three. For
                ' example, a path, 5, 10 and "Hallo" give a length of 5, so case 1 builds
                ' {"Hallo", " ", " "}. Blanks fill the unused slots so the dialog gets three
                ' texts. With fewer than three or more than six arguments no case matches and no
                ' dialog starts here.
                Case 0                        'kein text argument
                    texte.Add(" ")
                    texte.Add(" ")
                    texte.Add(" ")
                    Unterschrift_starten_parameter(texte)
                Case 1 '1 text argument
                    texte.Add(args(4))
                    texte.Add(" ")
                    texte.Add(" ")
                    Unterschrift_starten_parameter(texte)
                Case 2 '2 text argumente
                    texte.Add(args(4))
                    texte.Add(args(5))
                    texte.Add(" ")
                    Unterschrift_starten_parameter(texte)
                Case 3 '3 text argumente
                    texte.Add(args(4))
                    texte.Add(args(5))
                    texte.Add(args(6))
                    Unterschrift_starten_parameter(texte)

            End Select

            'pad suchen
            Dim uPad As New wgssSTU.UsbDevices()

            ' If fewer pads are attached than PadNr, the window is restored and the search button
            ' is shown so the user can retry after plugging one in.
            If uPad.Count < PadNr Then
                Me.WindowState = FormWindowState.Normal
                MsgBox("Pad Nummer " & PadNr & " nicht gefunden", MsgBoxStyle.Critical, "Achtung")
                ButSuchen.Visible = True
            End If

            Add_log("Programm gestartet")

        Catch ex As Exception
            MsgBox("Upad Form Load" & ex.Message)
        End Try

    End Sub

    Public Sub IniDatei_lesen()
        Try
            Dim liste As New List(Of String)
            ' The line order in wacom.ini is fixed: path, start time, confirmation time, pad
            ' number. ButSpeichern writes it in the same order. A missing file or fewer than four
            ' lines raises an exception that is caught below, and any field assigned before the
            ' failing line keeps its new value.
            Dim iniDatei As String = Application.StartupPath & "\wacom.ini"
            Dim fs As New IO.FileStream(iniDatei, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)
            sr.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Do While sr.Peek() > -1
                liste.Add(sr.ReadLine())
            Loop
            sr.Close()
            fs.Close()

            Pfad = liste(0)
            ' The trailing backslash lets later code append file names such as unterschrift.txt
            ' directly to Pfad.
            If Pfad.EndsWith("\") = False Then Pfad = Pfad & "\" 'feststellen ob letzter char schon ein slash ist
            Startzeit = liste(1)
            Bestätigungszeit = liste(2)
            PadNr = liste(3)
            TxtPfad.Text = Pfad
            TxtStart.Text = Startzeit.ToString
            TxtBestätigungszeit.Text = Bestätigungszeit.ToString
            TxtPadNr.Text = PadNr.ToString
        Catch ex As Exception
            MsgBox("Ini Datei lesen" & ex.Message)
        End Try

    End Sub

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTxtDatei.Tick
        Try

            ' TimerTxtDatei calls this. ShowDialog inside the tick runs a nested message loop, so
            ' ticks keep arriving while the dialog is open. The flag check keeps those ticks from
            ' starting a second dialog.
            If File.Exists(Pfad & "unterschrift.txt") And flagpadaktiv = False Then
                Unterschrift_starten()
            End If

        Catch ex As Exception
            MsgBox("Timer " & ex.Message)
        End Try
    End Sub

    Private Sub ButSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSpeichern.Click
        Try
            Dim Strings(3) As String
            Strings(0) = TxtPfad.Text
            Strings(1) = TxtStart.Text
            Strings(2) = TxtBestätigungszeit.Text
            Strings(3) = TxtPadNr.Text


            ' Writes the four boxes in the order IniDatei_lesen expects, then rereads the file so
            ' the shared fields take the new values and the path gets its trailing backslash.
            System.IO.File.WriteAllLines(Application.StartupPath & "\wacom.ini", Strings)
            IniDatei_lesen()
        Catch ex As Exception
            MsgBox("But Speichern " & ex.Message)
        End Try

    End Sub

    Private Sub ButTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButTest.Click
        Try

            'pad suchen
            Dim uPad As New wgssSTU.UsbDevices()

            If uPad.Count < PadNr Then
                Me.WindowState = FormWindowState.Normal
                MsgBox("Pad Nummer " & PadNr & " nicht gefunden", MsgBoxStyle.Critical, "Achtung")
            End If

            'datei unterschrift.txt vorbereiten
            If Not File.Exists(Application.StartupPath & "\unterschrift.txt") Then
                ' When the program folder has no request file yet, a three-line sample is created
                ' so the test has texts to show.
                Dim Strings(2) As String
                Strings(0) = "Bitte unterschreiben"
                Strings(1) = "Bitte unterschreiben1"
                Strings(2) = "Bitte unterschreiben2"
                System.IO.File.WriteAllLines(Application.StartupPath & "\unterschrift.txt", Strings)
            End If

            ' Copies the sample into the watched folder, overwriting any pending request. The
            ' polling timer then handles it like a real request.
            File.Copy(Application.StartupPath & "\unterschrift.txt", Pfad & "unterschrift.txt", True)
        Catch ex As Exception
            MsgBox("But Test " & ex.Message)
        End Try


    End Sub

    Public Sub Unterschrift_starten()

        Try
            ' The flag is set first so that timer ticks during the pause and during the modal
            ' dialog skip polling.
            flagpadaktiv = True
            ' Pauses half a second on the UI thread before the request file is opened.
            Threading.Thread.Sleep(500)
            Dim liste As New List(Of String)
            Dim unterschriftDatei As String = Pfad & "unterschrift.txt"
            Dim fs As New IO.FileStream(unterschriftDatei, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)
            sr.BaseStream.Seek(0, IO.SeekOrigin.Begin)

            ' Each line of the request file becomes one dialog text.
            Do While sr.Peek() > -1
                liste.Add(sr.ReadLine())
            Loop
            sr.Close()
            fs.Close()

            ' The request is deleted once read so it is not picked up again, and u.bmp and
            ' abbruch.war from an earlier run are removed. File.Delete does not fail when a file
            ' is absent.
            File.Delete(Pfad & "unterschrift.txt")
            File.Delete(Pfad & "u.bmp")
            File.Delete(Pfad & "abbruch.war")


            'pad suchen
            Dim uPad As New wgssSTU.UsbDevices()


            If uPad.Count < PadNr Then
                Me.WindowState = FormWindowState.Normal
                MsgBox("Pad Nummer " & PadNr & " nicht gefunden", MsgBoxStyle.Critical, "Achtung")
                flagpadaktiv = False ' no dialog ran, so the next request is taken again
            Else
                Add_log("Unterschrift txt erkannt")
                frmUnterschrift.Texte = liste
                frmUnterschrift.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unterschrift starten " & ex.Message)
        End Try


    End Sub

    Public Sub Unterschrift_starten_parameter(liste As List(Of String))
        Try
            flagpadaktiv = True  'deaktiviert die abfrage der unterschrift.txt
            ' Clears the same files as Unterschrift_starten, but the texts come from the
            ' arguments, so no request file is read here.
            File.Delete(Pfad & "unterschrift.txt")
            File.Delete(Pfad & "u.bmp")
            File.Delete(Pfad & "abbruch.war")


            Dim uPad As New wgssSTU.UsbDevices()
            If uPad.Count < PadNr Then
                Me.WindowState = FormWindowState.Normal
                MsgBox("Pad Nummer " & PadNr & " nicht gefunden", MsgBoxStyle.Critical, "Achtung")
            Else
                frmUnterschrift.Texte = liste
                frmUnterschrift.ShowDialog()
                ' In command line mode the program ends after one signature. This runs inside Load, so
                ' the close waits for the message loop; closing here would dispose the form too early.
                BeginInvoke(New MethodInvoker(AddressOf Close))
            End If

        Catch ex As Exception
            MsgBox("Unterschrift starten parameter " & ex.Message)
        End Try


    End Sub

    Private Sub ButSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSuchen.Click


        Dim uPad As New wgssSTU.UsbDevices()
        ' Rechecks the pad count after the user attaches a pad. On success the window goes back to
        ' its minimized idle state.
        If uPad.Count < PadNr Then
            Me.WindowState = FormWindowState.Normal
            MsgBox("Pad Nummer " & PadNr & " nicht gefunden", MsgBoxStyle.Critical, "Achtung")

        Else
            MsgBox("UPad gefunden", MsgBoxStyle.Exclamation, "Achtung")
            ButSuchen.Visible = False
            Me.WindowState = FormWindowState.Minimized
        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TimerVerz_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerVerz.Tick
        ' Stopping the timer first makes this a one-shot delay. The signature form is then closed
        ' and disposed.
        TimerVerz.Stop()
        frmUnterschrift.Close()
        frmUnterschrift.Dispose()
    End Sub

End Class
