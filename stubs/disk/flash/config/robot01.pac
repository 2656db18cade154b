' Default robot configuration

Begin: 1.0

DI: 2000, 0, 0, 0, "Number of axes" = 1
DI: 2002, 0, 0, 0, "Robot name" = "Robot"
DI: 2003, 0, 0, 0, "Axis mask" = 1
DI: 2012, 0, 0, 0, "Axis name" = "Axis 1", "Axis 2", "Axis 3", "Axis 4", "Axis 5"
DI: 10008, 0, 0, 0, "Servo board configuration code" = 0
DI: 10020, 0, 0, 0, "Axis capability bitmask" = 0, 0, 0, 0, 0
DI: 10025, 0, 0, 0, "Minor axis number" = 0, 0, 0, 0, 0
DI: 10026, 0, 0, 0, "Encoder channel number" = 1, 2, 3, 4, 5
DI: 10027, 0, 0, 0, "Encoder type" = 1, 1, 1, 1, 1
DI: 10028, 0, 0, 0, "Amplifier channel number" = 1, 2, 3, 4, 5
DI: 10029, 0, 0, 0, "Amplifier type" = 1, 1, 1, 1, 1
DI: 10030, 0, 0, 0, "Commutation method" = 0, 0, 0, 0, 0
DI: 10031, 0, 0, 0, "Commutation encoder axis" = 1, 2, 3, 4, 5
End:

' End of file
