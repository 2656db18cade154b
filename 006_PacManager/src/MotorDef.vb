''' <summary>
''' Builds a per-motor parameter set from a robot definition and moves one motor's values between it
''' and the robot. The constructor seeds a description entry and copies the robot's motor-scoped
''' data IDs, except those it lists. SetMotorDef then fills each entry from the robot's
''' comma-separated per-axis values, and MergeMotorDef writes the entries back at the same axis
''' slot. StoreMotorDef and LoadMotorDef encode and decode the whole set through a file.
''' </summary>
Public Class MotorDef
    Public MotorPAC As New PacFileObject
    Public Sub New(ByVal robDef As PacFileObject)
        MotorPAC.DataIDs.Clear()

        Dim v As New DataID
        ' Entry -1000 holds a quoted description string; MergeMotorDef skips -1000, so it is never
        ' written back into the robot.
        v.DataID = -1000
        v.DataType = DataIDDef.PType.Pstring
        v.IdLabel = "Description"
        v.IdData = """none"""
        MotorPAC.DataIDs.Add(v)

        'Process the ROBDEF.VR ints storing only { MOTOR, MOTOREX ro MOTORIN data ids 
        '  exclude the following MapIDS 
        '  flags which end with a z
        '  external limit switch connections

        Dim v1, v2 As DataID
        For Each v1 In robDef.DataIDs
            With v1
                ' Entries whose depth key is not motor, motorex or motorin are ignored.
                Select Case .DataDepthKey
                    Case "motor", "motorex", "motorin"
                        Select Case .DataID
                            ' Every ID listed in this and the following Case clauses is left out
                            ' of MotorPAC; only Case Else adds a copy.
                            Case 2010, 2305, 2803
                                ' skip these 
                            Case 2804, 2805, 2807
                            Case 10021, 10025, 10026, 10028, 10029
                            Case 10031, 10105, 10106, 10107, 10122
                            Case 10123, 10124, 10211, 10212, 10213
                            Case 10216, 10610, 10625, 10675
                                ' the ext global stuff here 
                                ' make a copy of the data id
                            Case Else
                                v2 = New DataID
                                v2 = v1.Copy
                                MotorPAC.DataIDs.Add(v2)
                        End Select
                End Select
            End With
        Next
    End Sub
    <System.ComponentModel.DescriptionAttribute("Axis name (2012)"), _
   System.ComponentModel.CategoryAttribute("1. Indentity"), _
   System.ComponentModel.DefaultValueAttribute(0)> _
   Public ReadOnly Property MotorName() As String
        Get
            Return MotorPAC.pdbNumS(2012)
        End Get
    End Property
    <System.ComponentModel.CategoryAttribute("2. Configuration"), _
    System.ComponentModel.DescriptionAttribute("Motor commutation method"), _
    System.ComponentModel.DefaultValueAttribute(0)> _
    Public ReadOnly Property MotorCommutationMethod() As String
        Get
            Return MotorPAC.pdbNumS(10030)
        End Get
    End Property
    Public MotorNumber As Integer = 0
    Public MotorIsSplitAxis As Boolean = False
    Public MotorDescription As String = ""
    Public IsModified As Boolean = False

    Public Sub SetMotorDef(ByVal RobDef As RobotDef, ByVal MotorIdx As Integer)
        MotorNumber = MotorIdx

        Console.WriteLine("SetMotor Def = " & MotorIdx)
        Console.WriteLine("------" & vbCrLf)

        Dim v1, v2 As DataID
        For Each v1 In MotorPAC.DataIDs
            For Each v2 In RobDef.RobotPAC.DataIDs
                ' Entries are matched by data ID, and the first robot entry with that ID is used.
                If v2.DataID = v1.DataID Then
                    Dim s, ss() As String
                    s = v2.IdData
                    ss = s.Split(",")
                    ' MotorIdx is 1-based, so IdData "10,20,30" with MotorIdx 2 gives "20". An
                    ' index larger than the number of values, or below 1, raises an index error.
                    v1.IdData = ss(MotorIdx - 1)
                    Exit For
                End If
            Next
        Next


    End Sub
    Public Sub MergeMotorDef(ByRef RobDef As RobotDef, ByVal motorIdx As Integer)
        Dim v1 As DataID
        Dim id As Integer
        Dim num As Single
        Dim NAxes, ik As Integer

        ' A negative status in ik from reading ID 2000 stops the merge before anything in the
        ' robot is changed.
        NAxes = RobDef.RobotPAC.GetPdbNum(2000, 0, ik)

        If ik < 0 Then
            MessageBox.Show("Robot must contain at least 1 axis", "Robot Axis Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        For Each v1 In MotorPAC.DataIDs
            Select Case v1.DataID
                Case 2012
                    'must be string so ..
                    id = v1.DataID
                    Dim s As String
                    ' The axis name is trimmed and stored as a string in the zero-based slot
                    ' motorIdx - 1.
                    s = MotorPAC.GetPdbNumS(id, 0, ik).Trim
                    RobDef.RobotPAC.SetPdbNumS(id, motorIdx - 1, s)

                ' The robot keeps its existing values for these IDs.
                Case -1000, -1001, 10026, 10028, 10031
                    ' we protect the stored objects which are not number values from being changed
                    ' these include the work date and work who.
                    ' we also protect the split axis partners
                    ' you can't copy axis data before axis 1 is in existance

                Case Else
                    id = v1.DataID
                    num = MotorPAC.GetPdbNum(id, 0, ik)
                    ' A value is written only if it was read successfully. A negative result from
                    ' SetPdbNum is reported, but the loop goes on with the next ID.
                    If ik >= 0 Then
                        Dim n As Integer = RobDef.RobotPAC.SetPdbNum(id, motorIdx - 1, num)
                        If n < 0 Then
                            MessageBox.Show("DataID " & id & " Not in destination.", "Merge data error", MessageBoxButtons.OK)
                        End If
                    End If
            End Select
        Next

    End Sub
    Public Sub StoreMotorDef(ByVal PathFile As String, ByVal Mode As ResourceDest)

        Dim s As String = MotorPAC.EncodeData()
        ' The cast to Resource relies on ResourceDest values matching Resource values.
        PutFile(CType(Mode, Resource), "", PathFile, s)
    End Sub
    Public Function LoadMotorDef(ByVal PathFile As String, ByVal mode As ResourceDest) As Boolean
        Dim s As String
        GetFile(CType(mode, Resource), PathFile, s)
        ' The result reflects only whether decoding succeeded.
        Dim b As Boolean = MotorPAC.DecodeData(s)
        Return b
    End Function
End Class
