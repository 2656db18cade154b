''' <summary>
''' Picks the location where motor definitions are stored; converted to Resource.
''' </summary>
Public Enum ResourceDest
    PClocal
    RemoteConfig
End Enum
