' Shows a full-screen overlay: at construction it copies the desktop into a bitmap used as the
' form's background, and the user then drags to outline a region with shRect. On mouse release the
' outlined region is cropped from that background and saved as JPEG to SharedPath, so that path
' must be set before the button is released. StopDraw is 1 while idle and 0 during a drag, so
' MouseMove only resizes the outline between press and release. XLo and YLo hold the press point,
' and XHi and YHi hold the latest pointer position.
Imports System.Drawing.Imaging
Class OneClik
    Dim YLo As Double
    Dim XLo As Double
    Dim XHi As Double
    Dim YHi As Double
    Dim StopDraw As Double
    ''' <summary>
    ''' Holds the last cropped selection; it stays Nothing unless a drag with nonzero width and
    ''' height completes.
    ''' </summary>
    Public myWin As System.Drawing.Image

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Runs while the form is still unshown, so the capture does not include this overlay.
        GrabScreen()

    End Sub

    Private Sub GrabScreen()
        ' Creates a new device context in memory
        'and copies the entire screen to it
        'Code that takes a screendump

        Dim hDesktopWindow As IntPtr
        Dim hDcDesktop As IntPtr
        Dim rc As RECT
        Dim hDcBmp As IntPtr
        Dim hMemDC As IntPtr
        Dim hBMP As IntPtr
        Dim hBMPOld As IntPtr
        Dim bmpScreen As System.Drawing.Image

        hDesktopWindow = GetDesktopWindow

        hDcDesktop = GetDC(hDesktopWindow)

        GetWindowRect(hDesktopWindow, rc)

        'need the height
        Dim w As Integer
        Dim h As Integer

        ' Right and Bottom serve as width and height, which equal the size when the desktop
        ' rectangle starts at 0,0; for example, 0,0,1920,1080 gives 1920x1080.
        w = rc.Right
        h = rc.Bottom

        hDcBmp = GetWindowDC(hDesktopWindow)

        hMemDC = CreateCompatibleDC(hDcBmp)

        ' The bitmap is made compatible with the window DC, not the new memory DC, because a fresh
        ' memory DC holds only a 1x1 monochrome bitmap.
        hBMP = CreateCompatibleBitmap(hDcBmp, w, h)

        ' Selecting hBMP gives BitBlt a destination; the previous object is kept so it can be put
        ' back before DeleteDC.
        hBMPOld = SelectObject(hMemDC, hBMP)
        Application.DoEvents()

        Application.DoEvents()

        BitBlt(hMemDC, 0, 0, w, h, hDcBmp, 0, 0, SRCCOPY)

        ' Restoring the old object deselects hBMP, so it can be read by FromHbitmap and deleted
        ' afterwards.
        SelectObject(hMemDC, hBMPOld)

        DeleteDC(hMemDC)

        ReleaseDC(hDesktopWindow, hDcBmp)

        ReleaseDC(hDesktopWindow, hDcDesktop)

        ' dis is da code from here uptoe delets obj as here is where we put in da bitmap

        bmpScreen = Bitmap.FromHbitmap(hBMP)
        ' The form takes the captured pixel size, so with the image drawn unscaled a point on the
        ' form matches the same background pixel.
        Width = w
        Height = h
        BackgroundImage = bmpScreen
        ' FromHbitmap copies the GDI bitmap into a managed one, so the GDI handle can be deleted
        ' right away.
        DeleteObject(hBMP)

        'did this to actually grab the screen stopped it form expanding
        BackgroundImageLayout = System.Windows.Forms.ImageLayout.None

    End Sub

    ''' <summary>
    ''' Resets the outline to hidden and zero size, and sets StopDraw so that moves before a press
    ''' draw nothing.
    ''' </summary>
    Private Sub OneClik_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.shRect.Visible = False
        Me.shRect.Width = 0
        Me.shRect.Height = 0
        StopDraw = 1
        Application.DoEvents()
        Me.Enabled = True

    End Sub

    Private Sub OneClik_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        StopDraw = 0
        XLo = X

        YLo = Y

    End Sub


    Private Sub OneClik_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        XHi = X
        YHi = Y

        If StopDraw = 0 Then

            ' Absolute differences keep the size positive whichever way the drag goes.
            Me.shRect.Width = Math.Abs((XHi - XLo))
            Me.shRect.Height = Math.Abs((YHi - YLo))
            Me.shRect.Visible = True

            ' The branches pick the top-left corner from the drag direction. For a press at
            ' (300,200) and a move to (100,250), the last branch gives Left 100 and Top 200, with
            ' size 200x50. When X or Y equals the anchor, no branch runs and Left and Top keep
            ' their earlier values.
            If XHi > XLo And YHi > YLo Then
                Me.shRect.Top = YLo
                Me.shRect.Left = XLo
            End If
            If XHi > XLo And YHi < YLo Then
                Me.shRect.Top = YHi
                Me.shRect.Left = XLo
            End If
            If XHi < XLo And YHi < YLo Then
                Me.shRect.Top = YHi
                Me.shRect.Left = XHi
            End If
            If XHi < XLo And YHi > YLo Then
                Me.shRect.Top = YLo
                Me.shRect.Left = XHi
            End If
        End If

        Application.DoEvents()

    End Sub

    Private Sub OneClik_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        StopDraw = 1

        ' The outline's position on the form lines up with background pixels, so it is used
        ' directly as the crop source.
        Dim selection As Rectangle = New Rectangle(Me.shRect.Left, Me.shRect.Top, Me.shRect.Width, Me.shRect.Height)

        If Me.shRect.Width > 0 And Me.shRect.Height > 0 Then
            Me.myWin = CaptureDeskTopRectangle(Me.BackgroundImage, selection, Me.shRect.Width, Me.shRect.Height)

            Try
                ' Any save failure shows a message prefixed "7:" and the form still goes on to
                ' close.
                Me.myWin.Save(SharedPath, Imaging.ImageFormat.Jpeg)
            Catch ex As Exception
                MsgBox("7:" + ex.Message)
            End Try
        End If


        ' Hiding the form ends the Visible wait loop in EtherealScreenGrab.
        Me.Visible = False

        ' A selection 1 pixel wide passes the earlier check and is saved, then reaches this test,
        ' which ends the whole application after the message.
        If Me.shRect.Width < 2 Or Me.shRect.Height < 2 Then
            MsgBox("No screen capture can be made.")
            Application.Exit()
        End If

        Me.shRect.Visible = False

        Me.Close()
        Return

    End Sub
End Class
