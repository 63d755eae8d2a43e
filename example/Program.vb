Module Program
    ' Usage: mono Example.exe grab.jpg, then drag over the overlay to save that region.
    Sub Main(ByVal args As String())
        Dim grab As New OneClikScreenGrab.EtherealClick
        grab.EtherealScreenGrab(args(0))
    End Sub
End Module
