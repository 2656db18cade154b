''' <summary>
''' Holds shared settings: the help file location, taken from the working directory at
''' initialisation, the activation topic for each product, and per-product activation flags.
''' </summary>
Module main
    Public GPLAppPath As String = System.IO.Directory.GetCurrentDirectory() & "\"
    Public GPLhelpFile As String = "Precise_Documentation_Library.chm"
    Public docActivatingGDS As String = "/GDS/Guidance_Development_Environment/gde_registration.htm"
    Public docActivatingPV As String = "/GDS/Guidance_Development_Environment/gde_registration.htm"
    Public gdsIsActivated As Boolean = False
    Public pvIsActivated As Boolean = False
End Module
