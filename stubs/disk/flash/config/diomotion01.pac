' Default diomotion01 configuration

Begin: 1.0

End:

' End of file
