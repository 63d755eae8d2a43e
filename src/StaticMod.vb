''' <summary>
''' Holds the JPEG output path, set by EtherealScreenGrab and read by OneClik.
''' </summary>
Public Module StaticMod
    Public SharedPath As String = ""
End Module
