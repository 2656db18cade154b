' Default gpl_vars configuration

Begin: 1.0

End:

' End of file
