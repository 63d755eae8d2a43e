Public Class EtherealClick
    Public Sub EtherealScreenGrab(ByVal sPathIn As String)
        Dim F1Count As Integer
        F1Count = 0
        Dim F1 As New OneClik
        F1.Show()
        ' Set after Show but before any mouse events run, since those only run inside DoEvents
        ' below.
        SharedPath = sPathIn
        ' At most about 1200 waits of 100 ms (about two minutes), then it closes the overlay and
        ' returns even without a selection.
        While F1.Visible = True
            Application.DoEvents()
            F1Count = F1Count + 1
            If F1Count > 1200 Then Exit While
            System.Threading.Thread.Sleep(100)
        End While
        F1.Close()

    End Sub
End Class
