Imports System                      ' The System namespace is an integral part of the .NET Framework.
Imports System.Drawing              ' The System.Drawing namespace includes the functions commonly used for drawing and painting.
Imports System.Windows.Forms        ' The System.Windows.Forms namespace includes the common user interface controls.
Imports wgssSTU                     ' The Wacom STU namespace to import. 
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic
Imports System.IO


Public Class frmUnterschrift
    Inherits Form
    Public Texte As List(Of String)
    Private m_capability As ICapability ' tablet capabilities.
    Private m_information As IInformation ' tablet information.
    Public m_tablet As Tablet ' tablet object.
    ''' <summary>
    ''' 0 means the pen is up and -1 means it is down, as set in onPenData and clearScreen.
    ''' </summary>
    Private m_isDown As Int16 ' current pen status.
    Private m_penData As List(Of IPenData) ' list of pen samples to draw.
    Private m_bitmap As Bitmap ' Offscreen bitmap.
    Private m_encodingMode As Byte ' Transmission mode.
    Private m_bitmapData As Byte() ' Bitmap data to send to the device.
    Public Device As Integer

    Public Sub New()
        InitializeComponent()
        AddHandler Me.FormClosed, AddressOf SignatureForm_Closed
        AddHandler Me.Load, AddressOf frmStart_Load
    End Sub

    ''' <summary>
    ''' Connects the pad that PadNr names (1 = the first; 0 in command-line mode also takes the first),
    ''' shows the request's text lines on the pad and in the window, and starts the timers.
    ''' </summary>
    Private Sub frmStart_Load(sender As Object, e As EventArgs)
        Try
            m_penData = New List(Of IPenData)
            m_penInk = New Pen(Color.DarkBlue, 2)
            Dim usbDevices As New UsbDevices()
            Dim usbDevice As IUsbDevice = usbDevices(Math.Max(PadNr, 1) - 1)
            m_tablet = New Tablet()
            Dim ec As IErrorCode = m_tablet.usbConnect(usbDevice, True)
            If ec.value <> 0 Then
                m_tablet = Nothing
                Throw New Exception("usbConnect Fehler " & ec.value)
            End If
            m_capability = m_tablet.getCapability()
            m_information = m_tablet.getInformation()

            m_bitmap = New Bitmap(m_capability.screenWidth, m_capability.screenHeight)
            Using gr As Graphics = Graphics.FromImage(m_bitmap), f As New Font(Font.FontFamily, 24)
                gr.Clear(Color.White)
                Dim y As Single = 20
                For Each text As String In Texte
                    gr.DrawString(text, f, Brushes.Black, 20, y)
                    y += f.Height * 1.5F
                Next
            End Using
            ' The window mirrors the pad, so Invalidate in clearScreen repaints it without ink.
            BackgroundImage = m_bitmap
            BackgroundImageLayout = ImageLayout.Stretch

            Dim png As New MemoryStream()
            m_bitmap.Save(png, Imaging.ImageFormat.Png)
            m_encodingMode = encodingMode.EncodingMode_1bit ' every pad takes 1-bit images
            m_bitmapData = New ProtocolHelper().resizeAndFlatten(png.ToArray(), 0, 0, m_bitmap.Width, m_bitmap.Height, m_capability.screenWidth, m_capability.screenHeight, m_encodingMode, wgssSTU.Scale.Scale_Fit, 0, 0)
            m_tablet.writeImage(m_encodingMode, m_bitmapData)
            m_tablet.setInkingMode(1)

            AddHandler m_tablet.onPenData, AddressOf onPenData
            AddHandler m_tablet.onGetReportException, AddressOf onGetReportException
            TimerStart.Interval = Startzeit * 1000
            TimerStart.Start()
            TimerAbbruch.Start()
        Catch ex As Exception
            MsgBox("frmStart Load " & ex.Message)
            flagpadaktiv = False
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Releases the pad; the log entry makes Add_log dispose this dialog, so the next request gets a
    ''' fresh one.
    ''' </summary>
    Private Sub SignatureForm_Closed(sender As Object, e As FormClosedEventArgs)
        Try
            If m_tablet IsNot Nothing Then
                RemoveHandler m_tablet.onPenData, AddressOf onPenData
                RemoveHandler m_tablet.onGetReportException, AddressOf onGetReportException
                m_tablet.setInkingMode(0)
                m_tablet.setClearScreen()
                m_tablet.disconnect()
            End If
            Add_log("Signature Form closed")
        Catch ex As Exception
            MsgBox("Signature Form Closed " & ex.Message)
        End Try
    End Sub

#Region "CoordinateSpaces"
    ' Space=tablet
    ' Translates pen data from tablet space to client space using the client drawing area size.
    Public m_penInk As Pen ' Pen object.
    Public PenDown As Boolean = False
    Public PenUp As Boolean = False

    ''' <summary>
    ''' Scales tablet coordinates to the client area, e.g. x=4800 with tabletMaxX 9600 and width 638
    ''' gives 319.
    ''' </summary>
    Private Function tabletToClient(ByVal penData As IPenData)
        Try
            Return New PointF(penData.x * Me.ClientSize.Width / m_capability.tabletMaxX, penData.y * Me.ClientSize.Height / m_capability.tabletMaxY)
        Catch ex As Exception
            MsgBox("tablet to client " & ex.Message)
        Finally

        End Try
    End Function

    ' Space=tablet
    ' Translates pen data from tablet space to screen space.
    Private Function tabletToScreen(ByVal penData As IPenData)
        Try
            Return Point.Round(New PointF(penData.x * m_capability.screenWidth / m_capability.tabletMaxX, penData.y * m_capability.screenHeight / m_capability.tabletMaxY))
        Catch ex As Exception
            MsgBox("tablet to screen" & ex.Message)
        Finally

        End Try
    End Function

    ' Space=client
    ' Translates the client-space point into screen space.
    Private Function clientToScreen(ByVal pt As Point)
        Try
            Return Point.Round(New PointF(pt.X * m_capability.screenWidth / Me.ClientSize.Width, pt.Y * m_capability.screenHeight / Me.ClientSize.Height))
        Catch ex As Exception
            MsgBox("client to screen " & ex.Message)
        Finally

        End Try
    End Function
#End Region
    Private Sub clearScreen()
        Try
            m_tablet.writeImage(m_encodingMode, m_bitmapData) ' Clearing the screen
            m_penData.Clear() ' Clear all pen data.
            m_isDown = 0 ' Clear all pen status.
            Invalidate() ' tell the form to repaint.
        Catch ex As Exception
            MsgBox("clear screen " & ex.Message)

        Finally

        End Try
    End Sub


    ''' <summary>
    ''' After the Catch runs, m_tablet and m_penData are Nothing, so nothing running later may use
    ''' them.
    ''' </summary>
    Sub onGetReportException(ByVal tabletEventsException As ITabletEventsException)
        Try

            tabletEventsException.getException() ' Handle the error here. Otherwise our client code would crash.

        Catch ex As Exception ' Note that if the exception is passed to the onGetReportException handler, then it returns an ITabletEventsException.

            Debug.Print("Error: " & ex.Message) 'here to show the error
            MessageBox.Show("Error: " & ex.Message)

            m_tablet.disconnect() ' Disconnect from the device.
            m_tablet = Nothing ' Get rid of the device.
            m_penData = Nothing ' Get rid of the sample set.
            flagpadaktiv = False ' as on every other way out, so the next request is taken
            Close() ' Close the form so the program can exit.
        Finally

        End Try


    End Sub

    ' Handle the pen data event.
    ' This drives a simple state-machine to update the pen status and samples to draw.
    Sub onPenData(ByVal penData As IPenData)

        ' A nonzero switch value in the sample means the pen is touching, since sw stays 0 here.
        Dim sw As Integer = 0 ' Switches state
        If penData.sw <> sw Then ' If the switches have changed
            If m_isDown = 0 Then ' If we were "up"
                If sw > 0 Then ' If we are now "down"
                    m_isDown = sw ' Then now we are down and store the switch value.
                Else
                    ' On first contact the pen counts as down (-1), and the no-signature timeout
                    ' is stopped.
                    m_isDown = -1
                    PenDown = True
                    TimerStart.Stop()
                End If
            Else ' We were "down"
            End If
            ' This draws a segment from the last stored sample to this one, so it needs at least
            ' one earlier sample.
            If m_penData.Count <> 0 And m_isDown = -1 Then ' For repaint to work this needs to be in the onPenData call of the object that repaint uses, otherwise InvokeRequired becomes true
                Dim gr As Graphics = CreateGraphics() ' Get our graphics context.
                gr.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                gr.InterpolationMode = Drawing2D.InterpolationMode.High
                gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Dim lastPoint = m_penData(m_penData.Count - 1)
                Dim lastPointScreen = tabletToClient(lastPoint)


                gr.DrawLine(m_penInk, lastPointScreen, tabletToClient(penData)) ' Draw the line.
                gr.Dispose() ' Get rid of the graphics context.

            End If
            If m_isDown = -1 Then ' If the pen is down
                m_penData.Add(penData) ' save the points values for stroke drawing.

            End If
        Else
            ' On lifting the pen, the confirmation wait restarts at Bestätigungszeit seconds, e.g.
            ' 3 gives 3000 ms.
            If m_isDown <> 0 Then ' If we were "down"
                PenUp = True
                PenDown = False
                TimerBestätigung.Interval = Bestätigungszeit * 1000
                TimerBestätigung.Start()
                m_isDown = 0 ' Then now we are up.
            Else
                ' We are up and remain up

            End If
            ' Lifted samples are stored only once a stroke exists, so GetSigImage can tell strokes
            ' apart by their sw value.
            If m_penData.Count <> 0 Then
                m_penData.Add(penData)
            End If
        End If


    End Sub
#Region "Bitmap"

    Public Function GetSigImage() As Bitmap
        Try
            Dim k As Single = 1.0F
            Dim dpi As Single = 92.0F
            Dim listx As New List(Of Int32)
            Dim listy As New List(Of Int32)
            Dim ptsbounds As Rectangle
            ptsbounds.Width = CInt(m_capability.screenWidth * k)
            ptsbounds.Height = CInt(m_capability.screenHeight * k)

            Try
                GetSigImage = New System.Drawing.Bitmap(ptsbounds.Width, ptsbounds.Height)
                Dim g As Graphics = Graphics.FromImage(GetSigImage)
                Dim sf As SizeF = AutoScaleDimensions
                Dim width As Single = 1.0F * k
                Dim pt2 As Point
                ' Bounds use samples 1 to Count-2, leaving out the first and last. With fewer than
                ' three samples the lists stay empty, Max throws, and the Catch returns Nothing.
                For i = 1 To m_penData.Count - 2
                    pt2 = tabletToScreen(m_penData(i))
                    listx.Add(pt2.X)
                    listy.Add(pt2.Y)
                Next
                Dim maxx As Int32 = listx.Max - listx.Min
                Dim maxy As Int32 = listy.Max - listy.Min
                Dim f As Decimal
                Dim p As Decimal
                Dim pb As Decimal
                ' p and pb are the signature's extent as a percentage of the bitmap width and
                ' height.
                pb = CDec(maxy / ptsbounds.Height * 100)
                p = CDec(maxx / ptsbounds.Width * 100)
                Dim density As Decimal
                ' Dividing 92 by the larger percentage makes the larger extent fill 92% of its
                ' side. For example, on an 800x480 bitmap a 400x120 extent gives p=50, pb=25,
                ' density=1.84, so it is drawn 736 px wide and 221 px high.
                If pb >= p Then
                    density = dpi / pb
                Else
                    density = dpi / p
                End If
                ' The offsets are added before scaling, so (coord+offset)*density shifts the
                ' minimum to the origin and centres the scaled extent. p is reused here for the x
                ' offset.
                f = -listy.Min + (ptsbounds.Height - maxy * density) / 2 / density
                p = -listx.Min + (ptsbounds.Width - maxx * density) / 2 / density
                ' This replaces m_penInk, which onPenData also uses for live drawing. With the
                ' designer's 6x13 font the width is 9.5/30.4, about 0.31.
                m_penInk = New Pen(Color.DarkBlue, width / 30.4F * ((sf.Width + sf.Height) / 2))
                m_penInk.EndCap = LineCap.Round
                m_penInk.StartCap = LineCap.Round
                m_penInk.LineJoin = LineJoin.MiterClipped
                g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                g.InterpolationMode = Drawing2D.InterpolationMode.High
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Dim white As New SolidBrush(Color.White)
                g.FillRectangle(white, 0, 0, ptsbounds.Width, ptsbounds.Height)
                white.Dispose()
                Dim pt1 As Point
                For i As Integer = 1 To m_penData.Count - 1
                    pt1 = tabletToScreen(m_penData(i - 1))
                    pt2 = tabletToScreen(m_penData(i))
                    pt1.X = CInt((pt1.X + p) * density)
                    pt1.Y = CInt((pt1.Y + f) * density)
                    pt2.X = CInt((pt2.X + p) * density)
                    pt2.Y = CInt((pt2.Y + f) * density)
                    ' A segment is drawn only if at least one end has a nonzero switch value;
                    ' segments between two lifted samples are skipped.
                    If m_penData(i - 1).sw > 0 Or m_penData(i).sw > 0 Then
                        g.DrawLine(m_penInk, pt1, pt2)
                    End If
                Next
                g.Dispose()
            Catch ex As Exception
                MsgBox("Exception: " & ex.Message)
                GetSigImage = Nothing
            Finally

            End Try
        Catch ex As Exception
            MsgBox("Get Sig Image " & ex.Message)
            GetSigImage = Nothing
        Finally

        End Try
    End Function
#End Region
    ''' <summary>
    ''' Fires if no pen contact stopped this timer. It cancels, and leaves abbruch.war and a log
    ''' entry.
    ''' </summary>
    Private Sub TimerStart_Tick(sender As Object, e As System.EventArgs) Handles TimerStart.Tick
        Try
            Me.TimerStart.Stop()
            Me.m_penData.Clear()
            flagpadaktiv = False
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            File.WriteAllLines(Pfad & "abbruch.war", {""})
            Add_log("Nichts geschrieben")
        Catch ex As Exception
            MsgBox("Timer Start " & ex.Message)


        End Try
    End Sub

    Private Sub TimerBestätigung_Tick(sender As Object, e As System.EventArgs) Handles TimerBestätigung.Tick
        Try
            ' The pen touched again before the wait ran out. The next lift restarts the timer, so
            ' saving waits for a full pause.
            If PenDown = True Then
                TimerBestätigung.Stop()

            Else
                TimerBestätigung.Stop()


                If m_penData.Count > 0 Then
                    Dim b As Bitmap
                    b = GetSigImage()
                    ' A tap or a stroke without extent gives no image: that ends as if nothing
                    ' was written, with abbruch.war.
                    If b Is Nothing Then
                        TimerStart_Tick(TimerStart, EventArgs.Empty)
                        Return
                    End If
                    ' The image is saved before clearScreen, because clearScreen empties
                    ' m_penData.
                    b.Save(Pfad & "u.bmp", Imaging.ImageFormat.Bmp)
                    b.Dispose()
                    clearScreen()
                    Add_log("Bitmap erstellt")
                Else
                    Add_log("Bestätigung Timeout")
                End If
                flagpadaktiv = False
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Timer Bestätigung " & ex.Message)

        Finally

        End Try
    End Sub

    Private Sub TimerAbbruch_Tick(sender As Object, e As EventArgs) Handles TimerAbbruch.Tick
        ' Polled every 500 ms. The abort file counts only while flagpadaktiv is set, and it is
        ' deleted first so it cannot cancel a later session.
        If File.Exists(Pfad & "abort.txt") And flagpadaktiv = True Then
            File.Delete(Pfad & "abort.txt")
            TimerStart.Stop()
            Me.m_penData.Clear()
            flagpadaktiv = False
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            File.WriteAllLines(Pfad & "abbruch.war", {""})
            Add_log("Abbruch erzeugt")
        End If
    End Sub
End Class
