' Declares Windows shell, user32 and gdi32 functions and the RECT layout they fill, plus a helper
' that crops a region out of an image that has already been captured. The capture form uses the
' desktop-window, device-context and BitBlt calls to copy the screen into a GDI bitmap. It then
' passes that image to CaptureDeskTopRectangle to cut out the user's selection.
Option Strict Off
Option Explicit On


Module Module1

    Private Const CSIDL_DESKTOP As Short = &H0S
    ''' <summary>
    ''' Raster operation that copies source pixels to the destination unchanged; BitBlt receives it
    ''' in GrabScreen.
    ''' </summary>
    Public Const SRCCOPY As Integer = &HCC0020
    ''' <summary>
    ''' Field order Left, Top, Right, Bottom matches the Win32 RECT that GetWindowRect writes
    ''' through its ByRef argument, so reordering the fields would scramble the values.
    ''' </summary>
    Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure


    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwnd As Integer, ByVal nFolder As Integer, ByRef Pidl As Integer) As Integer
    Private Declare Function SHGetPathFromIDList Lib "shell32" (ByRef Pidl As Integer, ByVal FolderPath As String) As Integer
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Declare Function GetDesktopWindow Lib "user32" () As IntPtr
    Declare Function GetDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Integer
    Declare Function StretchBlt Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal dwRop As Integer) As Integer
    Declare Function ReleaseDC Lib "user32" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hcd As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
    Declare Function GetWindowDC Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr
    Declare Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
    Declare Function SelectObject Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Declare Function BitBlt Lib "gdi32.dll" (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    Declare Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
    Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer


    Public Function ver1() As Long
        ver1 = 5
    End Function

    ''' <summary>
    ''' Only X and Y are read from capRect, and the size comes from the separate width and height
    ''' arguments. For example, capRect at (100,50) with 200 and 80 gives a 200x80 bitmap whose
    ''' pixel (0,0) is source pixel (100,50), in the source's pixel format.
    ''' </summary>
    Function CaptureDeskTopRectangle(ByVal bmpImage As Image, ByVal capRect As Rectangle, ByVal CapRectWidth As Integer, ByVal CapRectHeight As Integer) As Bitmap
        ' The Bitmap constructor throws for a zero or negative size, which is why OneClik only
        ' calls this when both dimensions are above zero.
        Dim bmpCapture As New Bitmap(CapRectWidth, CapRectHeight, bmpImage.PixelFormat)
        Dim grphTemp As Graphics
        Dim sourceRect As Rectangle
        Dim destRect As Rectangle


        sourceRect = New Rectangle(capRect.X, capRect.Y, CapRectWidth, CapRectHeight)
        grphTemp = Graphics.FromImage(bmpCapture)
        destRect = New Rectangle(0, 0, CapRectWidth, CapRectHeight)

        ' With pixel units and a destination the same size as the source rectangle, pixels are
        ' copied without scaling; any part of sourceRect outside bmpImage is left unpainted.
        grphTemp.DrawImage(bmpImage, destRect, sourceRect.X, sourceRect.Y, sourceRect.Width, sourceRect.Height, GraphicsUnit.Pixel)
        ' Only the drawing surface is released here; bmpCapture is returned undisposed and belongs
        ' to the caller.
        grphTemp.Dispose()

        Return bmpCapture
    End Function
End Module
