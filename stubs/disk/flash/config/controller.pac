' Controller configuration

Begin: 1.0

DI: 109, 0, 0, 0, "Network system name" = "Controller"
DI: 116, 0, 0, 0, "Robot types" = 1, 0, 0, 0
End:

' End of file
