' Default calib01 configuration

Begin: 1.0

End:

' End of file
