' Keeps shared state and two helpers: a process lookup and a rolling text log. IsAppRunning scans
' running processes for a matching executable path and can activate, close or kill the first
' match. Add_log reloads log.txt into the shared log dictionary, adds the new entry, then rewrites
' the file newest first. Only entries younger than 168 hours are written back.
Imports System.IO

Module modglobal
    Public log As New Dictionary(Of DateTime, String)
    Public Pfad As String
    Public Startzeit As Integer
    Public Bestätigungszeit As Integer
    Public flagpadaktiv As Boolean
    Public PadNr As Integer
    Public frmUnt As frmUnterschrift

    Public Enum eActionState
        DoNothing
        DoActivate
        DoClose
        DoKill
    End Enum


    ''' <summary>
    ''' Returns True at the first match once nAction has run, and False if that action throws. With
    ''' no match the loop ends and the default False is returned.
    ''' </summary>
    Public Function IsAppRunning(ByVal sFilename As String, Optional ByVal bCompareFullPath As Boolean = False, Optional ByVal nAction As eActionState = eActionState.DoNothing) As Boolean
        Dim bln As Boolean
        For Each OneProcess As Process In Process.GetProcesses
            Try
                'Check Each Running Process id filename match?
                Dim strCompareString As String = OneProcess.MainModule.FileName.ToLower
                If bCompareFullPath = True Then
                    bln = strCompareString = sFilename.ToLower
                Else
                    ' A leading backslash makes only whole file names match: "app.exe" matches
                    ' "c:\x\app.exe" but not "c:\x\myapp.exe".
                    bln = strCompareString.IndexOf("\" & sFilename.ToLower) > 0
                End If
                If bln = True Then
                    Try
                        If nAction = eActionState.DoActivate Then
                            AppActivate(OneProcess.MainWindowTitle)
                        ElseIf nAction = eActionState.DoClose Then
                            OneProcess.CloseMainWindow()
                        ElseIf nAction = eActionState.DoKill Then
                            OneProcess.Kill()
                        End If

                        Return True
                    Catch exc As Exception
                        Return False
                    End Try
                End If
            Catch exc As Exception
            End Try
        Next OneProcess
    End Function

    Public Sub Add_log(ByVal val As String)
        Try
            ' Rebuilding from the file each call keeps the dictionary equal to the file contents
            ' plus the new entry.
            log.Clear()
            If File.Exists(Application.StartupPath + "\log.txt") Then
                Dim lines As String() = File.ReadAllLines(Application.StartupPath + "\log.txt")
                For Each line As String In lines
                    Dim s() As String = line.Split(New Char() {";"c}, 2)
                    Dim t As DateTime
                    ' Lines are "time ; text"; the time text becomes the DateTime key, and
                    ' repeated times keep the first entry. Times are written to the millisecond,
                    ' so entries made within one second stay apart. A line without a separator or
                    ' a readable time is dropped, so it can't stop every later entry.
                    If s.Length = 2 AndAlso DateTime.TryParse(s(0), t) AndAlso Not log.ContainsKey(t) Then
                        log.Add(t, s(1))
                    End If
                Next
                ' Now is the key, so a second call in the same tick drops its message.
                If Not log.ContainsKey(Now) Then
                    log.Add(Now, val)
                End If
            Else
                If Not log.ContainsKey(Now) Then
                    log.Add(Now, val)
                End If
                File.Delete(Application.StartupPath + "\log.txt")
            End If

            Dim dict = From entry In log Order By entry.Key Descending Select entry
            Using sw As New StreamWriter(Application.StartupPath + "\log.txt")
                For Each entry In dict
                    Dim diffhours As TimeSpan = Now.Subtract(entry.Key)
                    ' 168 hours is seven days. An entry eight days old (192 hours) is not written
                    ' and is lost.
                    If diffhours.TotalHours < 168 Then
                        ' TrimStart removes the space that follows ";" on reading, so " ; " adds
                        ' no extra spaces on each rewrite.
                        sw.WriteLine(entry.Key.ToString("yyyy-MM-dd HH:mm:ss.fff") + " ; " + entry.Value.TrimStart(" "))
                    End If
                Next
            End Using

            If val = "Signature Form closed" Then
                frmUnterschrift.Dispose()
            End If
        Catch ex As Exception
        End Try

    End Sub


End Module
