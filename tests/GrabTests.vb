Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs EtherealScreenGrab as a caller does, on an X display (xvfb-run), with real mouse input
''' from xdotool over a full-screen pattern: red and blue above y 200, lime and yellow below,
''' split at x 300.
''' </summary>
Public Class GrabTests
    ' Client corners of the region marked in each drag, and the pattern colour at each quarter
    ' of it: (250,150) red, (350,150) blue, (250,250) lime, (350,250) yellow.
    Private Shared ReadOnly TopLeft As New Point(200, 100)
    Private Shared ReadOnly BottomRight As New Point(400, 300)

    Private ReadOnly JpegPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".jpg")

    <Fact>
    Public Sub SavesTheMarkedRegionAsJpeg()
        Assert.Null(Grab(JpegPath, TopLeft, BottomRight))
        AssertSavedRegion()
    End Sub

    ' Each drag direction must pick the same top-left corner of the marked region.
    <Theory>
    <InlineData(400, 300, 200, 100)>
    <InlineData(200, 300, 400, 100)>
    <InlineData(400, 100, 200, 300)>
    Public Sub AnyDragDirectionSavesTheSameRegion(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Assert.Null(Grab(JpegPath, New Point(x1, y1), New Point(x2, y2)))
        AssertSavedRegion()
    End Sub

    <Fact>
    Public Sub AClickWithoutDragSavesNothing()
        Assert.Equal("No screen capture can be made.", Grab(JpegPath, TopLeft, TopLeft))
        Assert.False(File.Exists(JpegPath))
    End Sub

    <Fact>
    Public Sub AFailedSaveTellsWhyAndClosesTheOverlay()
        Dim badPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "grab.jpg")
        Assert.StartsWith("7:", Grab(badPath, TopLeft, BottomRight))
        Assert.False(File.Exists(badPath))
        Assert.Empty(Application.OpenForms.OfType(Of OneClik))
    End Sub

    Private Sub AssertSavedRegion()
        Using saved As New Bitmap(JpegPath)
            Assert.Equal(New Size(200, 200), saved.Size)
            AssertNear(Color.Red, saved.GetPixel(50, 50))
            AssertNear(Color.Blue, saved.GetPixel(150, 50))
            AssertNear(Color.Lime, saved.GetPixel(50, 150))
            AssertNear(Color.Yellow, saved.GetPixel(150, 150))
        End Using
        File.Delete(JpegPath)
    End Sub

    ' JPEG is lossy, so each channel may differ a little.
    Private Shared Sub AssertNear(expected As Color, actual As Color)
        Assert.True(Math.Abs(CInt(expected.R) - actual.R) < 40 AndAlso Math.Abs(CInt(expected.G) - actual.G) < 40 AndAlso
                    Math.Abs(CInt(expected.B) - actual.B) < 40, $"expected {expected}, got {actual}")
    End Sub

    ''' <summary>
    ''' Shows the pattern, then calls EtherealScreenGrab while xdotool drags from one client point
    ''' of the overlay to the other. Returns the text of the message box shown, which it answers,
    ''' or Nothing.
    ''' </summary>
    Private Shared Function Grab(jpeg As String, start As Point, finish As Point) As String
        Dim message As String = Nothing
        Dim done As Boolean = False
        Using pattern As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual,
                                         .Bounds = Screen.PrimaryScreen.Bounds}
            AddHandler pattern.Paint, AddressOf PaintPattern
            pattern.Show()
            For i As Integer = 1 To 5
                Application.DoEvents()
                Thread.Sleep(100)
            Next

            Dim driver As Task = Task.Run(
                Sub()
                    Dim overlay As OneClik = Nothing
                    Do While overlay Is Nothing
                        Thread.Sleep(100)
                        overlay = OpenForms().OfType(Of OneClik).FirstOrDefault(Function(f) f.Visible)
                    Loop
                    Thread.Sleep(300)
                    Dim origin As Point = CType(overlay.Invoke(Function() overlay.PointToScreen(Point.Empty)), Point)
                    Xdotool("mousemove", origin.X + start.X, origin.Y + start.Y, "mousedown 1 sleep 0.2 mousemove",
                            origin.X + (start.X + finish.X) \ 2, origin.Y + (start.Y + finish.Y) \ 2, "sleep 0.2 mousemove",
                            origin.X + finish.X, origin.Y + finish.Y, "sleep 0.2 mouseup 1")
                    Do Until done
                        Dim box As Form = OpenForms().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                        If box IsNot Nothing Then
                            ' Mono's message box keeps its text in this field.
                            message = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                            box.Invoke(Sub() box.Close())
                            Exit Do
                        End If
                        Thread.Sleep(100)
                    Loop
                End Sub)

            Call New EtherealClick().EtherealScreenGrab(jpeg)
            done = True
            driver.Wait()
        End Using
        Return message
    End Function

    Private Shared Sub PaintPattern(sender As Object, e As PaintEventArgs)
        e.Graphics.Clear(Color.Red)
        e.Graphics.FillRectangle(Brushes.Blue, 300, 0, 2000, 200)
        e.Graphics.FillRectangle(Brushes.Lime, 0, 200, 300, 2000)
        e.Graphics.FillRectangle(Brushes.Yellow, 300, 200, 2000, 2000)
    End Sub

    Private Shared Function OpenForms() As Form()
        Try
            Return Application.OpenForms.Cast(Of Form).ToArray()
        Catch ex As InvalidOperationException
            Return {} ' changed while read on the overlay's thread; the caller reads again
        End Try
    End Function

    Private Shared Sub Xdotool(ParamArray args As Object())
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", String.Join(" ", args)) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub
End Class
