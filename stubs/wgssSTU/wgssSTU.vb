' Stand-in for the signature pad's COM library wgssSTU, which needs a pad on USB and Windows COM.
' It simulates one pad model (screen 800 x 480, tablet 9600 x 6000) from files in the folder that
' the environment variable WGSSSTU_DIR names:
'   pads.txt   how many pads are connected (no setting or no file: 1)
'   pen.txt    what the pen does, one sample "x y sw" a line (no file: the pen never touches)
'   screen.png written at every writeImage and setClearScreen: what the pad's display shows
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Public Enum encodingMode As Byte
    EncodingMode_1bit = 1
End Enum

Public Enum Scale
    Scale_Fit = 1
End Enum

Public Class IUsbDevice
    Friend index As Integer
End Class

Public Class IErrorCode
    Public value As Integer
End Class

Public Class IInformation
End Class

Public Class ICapability
    Public ReadOnly Property screenWidth As Integer = 800
    Public ReadOnly Property screenHeight As Integer = 480
    Public ReadOnly Property tabletMaxX As Integer = 9600
    Public ReadOnly Property tabletMaxY As Integer = 6000
End Class

Public Class IPenData
    Public x, y, sw As Integer
End Class

Public Class ITabletEventsException
    Friend line As String

    Public Sub getException()
        Throw New InvalidDataException("pen.txt: keine Stiftprobe: """ & line & """")
    End Sub
End Class

Friend Module Pad
    ''' <summary>The path of a file of the stand-in pad, or Nothing without WGSSSTU_DIR.</summary>
    Function PadFile(name As String) As String
        Dim dir As String = Environment.GetEnvironmentVariable("WGSSSTU_DIR")
        Return If(String.IsNullOrEmpty(dir), Nothing, Path.Combine(dir, name))
    End Function

    Function PadCount() As Integer
        Dim f As String = PadFile("pads.txt")
        If f Is Nothing OrElse Not File.Exists(f) Then Return 1
        Return CInt(File.ReadAllText(f).Trim())
    End Function
End Module

Public Class UsbDevices
    Public ReadOnly Property Count As Integer = PadCount()

    Default Public ReadOnly Property Item(index As Integer) As IUsbDevice
        Get
            If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
            Return New IUsbDevice With {.index = index}
        End Get
    End Property
End Class

Public Class Tablet
    Public Event onPenData(penData As IPenData)
    Public Event onGetReportException(tabletEventsException As ITabletEventsException)

    Private ReadOnly m_capability As New ICapability()
    Private m_connected As Boolean

    ''' <summary>Connects while the pad is still plugged in, then plays pen.txt back, a sample
    ''' about every 5 ms, on the thread that connected, as the real library raises its events.</summary>
    Public Function usbConnect(usbDevice As IUsbDevice, exclusiveLock As Boolean) As IErrorCode
        If usbDevice.index >= PadCount() Then Return New IErrorCode With {.value = 1}
        m_connected = True
        Dim pen As String = PadFile("pen.txt")
        If pen IsNot Nothing AndAlso File.Exists(pen) Then
            Dim lines As String() = File.ReadAllLines(pen)
            Dim context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext())
            Dim player As New Thread(Sub()
                                         For Each line As String In lines
                                             Thread.Sleep(5)
                                             If Not m_connected Then Return
                                             context.Post(AddressOf Raise, line)
                                         Next
                                     End Sub)
            player.IsBackground = True
            player.Start()
        End If
        Return New IErrorCode()
    End Function

    Private Sub Raise(line As Object)
        If Not m_connected Then Return
        Dim parts As String() = CStr(line).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        Dim x, y, sw As Integer
        If parts.Length = 3 AndAlso Integer.TryParse(parts(0), x) AndAlso Integer.TryParse(parts(1), y) AndAlso Integer.TryParse(parts(2), sw) Then
            RaiseEvent onPenData(New IPenData With {.x = x, .y = y, .sw = sw})
        Else
            RaiseEvent onGetReportException(New ITabletEventsException With {.line = CStr(line)})
        End If
    End Sub

    Public Sub disconnect()
        m_connected = False
    End Sub

    Public Function getCapability() As ICapability
        Return m_capability
    End Function

    Public Function getInformation() As IInformation
        Return New IInformation()
    End Function

    ''' <summary>The stand-in pad draws no ink of its own.</summary>
    Public Sub setInkingMode(mode As Byte)
    End Sub

    ''' <summary>Shows 1-bit data from ProtocolHelper.resizeAndFlatten: a set bit is black.</summary>
    Public Sub writeImage(encodingMode As Byte, data As Object)
        Dim bits As Byte() = CType(data, Byte())
        Dim w As Integer = m_capability.screenWidth, stride As Integer = (w + 7) \ 8
        Dim argb(w * m_capability.screenHeight - 1) As Integer
        For i As Integer = 0 To argb.Length - 1
            Dim black As Boolean = (bits((i \ w) * stride + (i Mod w) \ 8) And (&H80 >> (i Mod 8))) <> 0
            argb(i) = If(black, Color.Black, Color.White).ToArgb()
        Next
        ShowScreen(argb)
    End Sub

    Public Sub setClearScreen()
        ShowScreen(Enumerable.Repeat(Color.White.ToArgb(), m_capability.screenWidth * m_capability.screenHeight).ToArray())
    End Sub

    Private Sub ShowScreen(argb As Integer())
        Dim screen As String = PadFile("screen.png")
        If screen Is Nothing Then Return
        Using bmp As New Bitmap(m_capability.screenWidth, m_capability.screenHeight, PixelFormat.Format32bppArgb)
            Dim data As BitmapData = bmp.LockBits(New Rectangle(Point.Empty, bmp.Size), ImageLockMode.WriteOnly, bmp.PixelFormat)
            Marshal.Copy(argb, 0, data.Scan0, argb.Length)
            bmp.UnlockBits(data)
            bmp.Save(screen, ImageFormat.Png)
        End Using
    End Sub
End Class

Public Class ProtocolHelper
    ''' <summary>Decodes a PNG or BMP image, fits it centred onto a white screen and returns it as
    ''' 1-bit data: a bit a pixel, most significant first, set for dark pixels, rows padded to whole
    ''' bytes.</summary>
    Public Function resizeAndFlatten(bitmapData As Object, xOffset As Integer, yOffset As Integer, width As Integer, height As Integer, screenWidth As Integer, screenHeight As Integer, encodingMode As Byte, scale As Scale, background As Byte, reserved As Integer) As Object
        Dim stride As Integer = (screenWidth + 7) \ 8
        Dim bits(stride * screenHeight - 1) As Byte
        Dim argb(screenWidth * screenHeight - 1) As Integer
        Using source As Image = Image.FromStream(New MemoryStream(CType(bitmapData, Byte())))
            Using fitted As New Bitmap(screenWidth, screenHeight, PixelFormat.Format32bppArgb)
                Dim k As Single = Math.Min(screenWidth / source.Width, screenHeight / source.Height)
                Using g As Graphics = Graphics.FromImage(fitted)
                    g.Clear(Color.White)
                    g.DrawImage(source, (screenWidth - source.Width * k) / 2, (screenHeight - source.Height * k) / 2, source.Width * k, source.Height * k)
                End Using
                Dim data As BitmapData = fitted.LockBits(New Rectangle(Point.Empty, fitted.Size), ImageLockMode.ReadOnly, fitted.PixelFormat)
                Marshal.Copy(data.Scan0, argb, 0, argb.Length)
                fitted.UnlockBits(data)
            End Using
        End Using
        For i As Integer = 0 To argb.Length - 1
            Dim b As Integer = (i \ screenWidth) * stride + (i Mod screenWidth) \ 8
            If Color.FromArgb(argb(i)).GetBrightness() < 0.5 Then bits(b) = bits(b) Or CByte(&H80 >> (i Mod 8))
        Next
        Return bits
    End Function
End Class
