''' <summary>
''' Checks that CaptureDeskTopRectangle copies the block at the rectangle's corner, using a source
''' whose pixels encode their own coordinates so any offset shows up as a mismatch.
''' </summary>
Public Class CaptureTests
    <Fact>
    Public Sub CopiesTheBlockAtCapRectsCorner()
        ' Each source pixel holds its own coordinates: red x Mod 256, blue x \ 256, green y.
        Dim source As New Bitmap(320, 140)
        For x As Integer = 0 To 319
            For y As Integer = 0 To 139
                source.SetPixel(x, y, Color.FromArgb(x Mod 256, y, x \ 256))
            Next
        Next

        ' Capture pixel (0,0) must equal source pixel (100,50), and the last, (199,79), maps to
        ' source (299,129), inside the 320 by 140 source.
        Dim capture As Bitmap = CaptureDeskTopRectangle(source, New Rectangle(100, 50, 200, 80), 200, 80)

        Assert.Equal(New Size(200, 80), capture.Size)
        For x As Integer = 0 To 199
            For y As Integer = 0 To 79
                Assert.Equal(source.GetPixel(100 + x, 50 + y), capture.GetPixel(x, y))
            Next
        Next
    End Sub
End Class
