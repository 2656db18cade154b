''' <summary>
''' Models parameter files as lists of numbered data entries. PacFileDefObject reads "DD:"
''' definition records into DataIDDef objects, and PacFileObject reads and writes "DI:" value
''' records as DataID objects, each holding its values as one comma-separated string.
''' PacFileObject.DecodeData fills DataIDs and takes type, depth and range from GetDataIDDef. After
''' that, pdbNumS, GetPdbNumS/SetPdbNumS and GetPdbNum/SetPdbNum read or change values by data ID
''' and element index, and EncodeData turns the list back into text. ControllerDef and RobotDef wrap
''' PacFileObject instances and expose chosen data IDs as PropertyGrid properties, so their files
''' must be decoded before those properties give values.
''' </summary>
Public Class DataIDDef
    Public DataID As Integer
    ''' <summary>
    ''' Stays Unknown unless a decoder matches DataTypeDesc; PacFileObject's pdbNumS setter adds
    ''' quotes only for Pstring entries.
    ''' </summary>
    Public DataType As PType = PType.Unknown
    Public DataTypeDesc As String
    ''' <summary>
    ''' Holds either a PacFileDefObject.DepthType code, all of which are negative, or the integer
    ''' written in DataDepthKey; DataDepthKey keeps the original text.
    ''' </summary>
    Public DataDepth As Integer
    Public DataDepthKey As String
    Public DataMin As Single = 0
    Public DataMax As Single = 0

    ''' <summary>
    ''' Members after Unknown take the values 1 to 9 in order; DecodeData maps lowercase type words
    ''' to them, with "string" giving Pstring.
    ''' </summary>
    Enum PType
        Unknown = 0
        [Pstring]
        Uint
        [Int]
        [Float]
        [Bool]
        Dout
        Din
        Ain
        Aout
    End Enum

End Class

''' <summary>
''' Object containing a pac file definitions
''' </summary>
''' <remarks></remarks>
Public Class PacFileDefObject
    Public FileName As String

    ''' <summary>
    ''' Holds DataIDDef objects, appended in file order by DecodeData.
    ''' </summary>
    Public DataIDs As New ArrayList
    Public FileOrigin As Resource = Resource.PClocal

    Enum Resource
        PClocal
        RemoteConfig
    End Enum
    ''' <summary>
    ''' The negative codes keep named depths apart from ordinary numeric keys, which DecodeData
    ''' stores as the number itself; unknown marks a key that was neither a name nor a number.
    ''' </summary>
    Enum DepthType
        unknown = -999
        axis = -100
        belt = -101
        cart = -102
        motor = -103
        motorex = -104
        node = -105
        motorin = -106
    End Enum

    ''' <summary>
    ''' Reads every "DD:" record into a DataIDDef appended to DataIDs; the list is not cleared
    ''' first, so a second call adds a second set. Each record runs to the next "DD:" or, for the
    ''' last one, to the first "End:", and holds five comma-separated fields: ID, type word, depth
    ''' key, min, max. For example "DD: 7, Float, motor, 0, 100" gives DataID 7, PType.Float,
    ''' DataDepth -103, DataMin 0 and DataMax 100.
    ''' </summary>
    Public Sub DecodeData(ByVal FileData As String)
        Dim rxool As Text.RegularExpressions.MatchCollection
        Dim rxoolBegin As Text.RegularExpressions.MatchCollection
        Dim rxoolEnd As Text.RegularExpressions.MatchCollection
        Dim NewSearchKey As String
        Dim PosEnd As Integer
        Dim PosBegin As Integer
        Dim DataLines() As String
        Dim DataLinesNdx As Integer
        Dim DataArray As String()
        Dim DataArrayNdx As Integer
        Dim DataIDNum As Integer
        Dim DataFirst As Integer
        Dim ValueArrayNdx As Integer
        Dim DataString As String
        Dim NewString As String
        Dim NewDataID As DataIDDef

        ' Any failure that escapes the inner Try is swallowed here: the caller gets no signal, and
        ' DataIDs keeps the records added before the failure.
        Try
            rxoolBegin = Text.RegularExpressions.Regex.Matches(FileData, "Begin:")
            rxoolEnd = Text.RegularExpressions.Regex.Matches(FileData, "End:")
            rxool = Text.RegularExpressions.Regex.Matches(FileData, "DD:")
            ' With no DD: markers nothing is added, and no End: marker is needed.
            If rxool.Count > 0 Then
                For DataLinesNdx = 0 To rxool.Count - 1
                    PosBegin = rxool(DataLinesNdx).Index + "DD:".Length
                    If DataLinesNdx < rxool.Count - 1 Then
                        PosEnd = rxool(DataLinesNdx + 1).Index
                    Else
                        ' The last record needs an End: marker; without one this index throws and
                        ' parsing stops, keeping the records already added.
                        PosEnd = rxoolEnd(0).Index
                    End If

                    ' The length leaves out the one character just before the next marker, which
                    ' in line-per-record text is the line feed; the Replace calls then remove any
                    ' CR or LF left inside.
                    NewSearchKey = FileData.Substring(PosBegin, PosEnd - PosBegin - 1).Trim
                    NewSearchKey = NewSearchKey.Replace(vbCr, "")
                    NewSearchKey = NewSearchKey.Replace(vbLf, "")
                    DataArray = NewSearchKey.Split(CChar(","))
                    NewDataID = New DataIDDef
                    ' A record with fewer than five fields, or with an ID, min or max that will
                    ' not convert, throws here and ends parsing of this record and all later ones.
                    NewDataID.DataID = CInt(DataArray(0).Trim)
                    NewDataID.DataTypeDesc = DataArray(1).Trim
                    NewDataID.DataDepthKey = DataArray(2).Trim
                    NewDataID.DataMin = CSng(DataArray(3).Trim)
                    NewDataID.DataMax = CSng(DataArray(4).Trim)

                    ' ToLower makes the match case-insensitive; any unlisted word leaves Unknown.
                    NewString = NewDataID.DataTypeDesc.ToLower
                    'Set DataType enum
                    If NewString = "int" Then
                        NewDataID.DataType = DataIDDef.PType.Int
                    ElseIf NewString = "uint" Then
                        NewDataID.DataType = DataIDDef.PType.Uint
                    ElseIf NewString = "bool" Then
                        NewDataID.DataType = DataIDDef.PType.Bool
                    ElseIf NewString = "float" Then
                        NewDataID.DataType = DataIDDef.PType.Float
                    ElseIf NewString = "string" Then
                        NewDataID.DataType = DataIDDef.PType.Pstring
                    ElseIf NewString = "din" Then
                        NewDataID.DataType = DataIDDef.PType.Din
                    ElseIf NewString = "dout" Then
                        NewDataID.DataType = DataIDDef.PType.Dout
                    ElseIf NewString = "ain" Then
                        NewDataID.DataType = DataIDDef.PType.Ain
                    ElseIf NewString = "aout" Then
                        NewDataID.DataType = DataIDDef.PType.Aout
                    Else
                        NewDataID.DataType = DataIDDef.PType.Unknown
                    End If


                    'Set data depth
                    Try
                        ' A key that is none of the names is parsed as an integer, so "3" gives 3
                        ' and "-100" gives the same value as axis. A non-numeric key makes CInt
                        ' throw, and the inner Catch stores unknown (-999) without dropping the
                        ' record.
                        NewString = NewDataID.DataDepthKey.ToLower
                        If NewString = "axis" Then
                            NewDataID.DataDepth = DepthType.axis

                        ElseIf NewString = "belt" Then
                            NewDataID.DataDepth = DepthType.belt
                        ElseIf NewString = "cart" Then
                            NewDataID.DataDepth = DepthType.cart
                        ElseIf NewString = "motor" Then
                            NewDataID.DataDepth = DepthType.motor
                        ElseIf NewString = "motorex" Then
                            NewDataID.DataDepth = DepthType.motorex
                        ElseIf NewString = "motorin" Then
                            NewDataID.DataDepth = DepthType.motorin
                        ElseIf NewString = "node" Then
                            NewDataID.DataDepth = DepthType.node
                        Else
                            NewDataID.DataDepth = CInt(NewDataID.DataDepthKey)
                        End If
                    Catch ex As Exception
                        NewDataID.DataDepth = DepthType.unknown
                    End Try
                    Me.DataIDs.Add(NewDataID)
                Next
            End If


        Catch ex As Exception
        End Try


    End Sub

End Class

''' <summary>
''' Object containing a pac file
''' </summary>
''' <remarks></remarks>
Public Class PacFileObject
    Public FileName As String = "None"
    ''' <summary>
    ''' Text before the first Begin: marker, as read by DecodeData; EncodeData writes it back
    ''' trimmed.
    ''' </summary>
    Public FileHeader As String = ""
    Public FileDescription As String = ""
    ''' <summary>
    ''' Holds DataID objects in file order; every lookup by ID uses the first match.
    ''' </summary>
    Public DataIDs As New ArrayList
    Public FileOrigin As Resource = Resource.PClocal
    ''' <summary>
    ''' Set only by the pdbNumS setter; SetPdbNumS and SetPdbNum leave it unchanged.
    ''' </summary>
    Public isModified As Boolean = False
    ''' <summary>
    ''' Assigned True only when a DecodeData run completes and never set back to False here, so a
    ''' later failing decode still reports True.
    ''' </summary>
    Public isValid As Boolean = False
    Enum Resource
        PClocal
        RemoteConfig
    End Enum

    ''' <summary>
    ''' Removes only the first entry with that ID, and an absent ID does nothing. Exit For right
    ''' after Remove is needed because continuing a For Each over an ArrayList after changing it
    ''' throws.
    ''' </summary>
    Public Sub RemoveDataID(ByVal DataIDNum As Integer)
        Dim DataID As DataID

        For Each DataID In Me.DataIDs
            If DataID.DataID = DataIDNum Then
                Me.DataIDs.Remove(DataID)
                Exit For
            End If
        Next


    End Sub

    ''' <summary>
    ''' Builds the file text in order: the trimmed header, a time-stamped comment line, "Begin:
    ''' 1.0", one DI line per entry in list order, then End: and a closing comment. Each DI line has
    ''' the layout DecodeData reads, e.g. ID 109, units 0 and 0, index 0, label Name and a quoted
    ''' data value become DI: 109, 0, 0, 0, "Name" = followed by that value.
    ''' </summary>
    Public Function EncodeData() As String
        Dim OutputString As String
        Dim DataID As DataID
        Dim NewSearchKey As String
        Dim SearchKeyEnd As String
        Dim SearchKeyData As String
        Dim TempString As String

        NewSearchKey = "Begin:"
        SearchKeyEnd = "End:"
        SearchKeyData = "DI:" ' PPPPPPP, PPP, PPP, III, LLLLLLL, DDDDDDD

        TempString = ""
        ' DecodeData takes everything before Begin: as the header, so the comment line added below
        ' comes back as header text, and each decode-and-encode cycle adds one more such line.
        TempString &= FileHeader.Trim & vbCrLf
        TempString &= "' Modified by Orbis Config Tool " & Now() & vbCrLf
        TempString &= vbCrLf
        TempString &= NewSearchKey & " 1.0" & vbCrLf
        TempString &= vbCrLf
        For Each DataID In DataIDs
            TempString &= "DI: "
            TempString &= DataID.DataID.ToString & ", "
            TempString &= DataID.IdUnit.ToString & ", "
            TempString &= DataID.IdUnit2.ToString & ", "
            TempString &= DataID.IdArrayIdx.ToString & ", "
            ' The label is written between quotes with no escaping; DecodeData reads it back as
            ' the text between the first two quotes of the record.
            TempString &= """" & DataID.IdLabel & """" & " = "
            ' IdData is written as stored, so string values keep the quotes added by the pdbNumS
            ' and SetPdbNumS setters.
            TempString &= DataID.IdData & vbCrLf
        Next
        TempString &= SearchKeyEnd & vbCrLf
        TempString &= vbCrLf
        TempString &= "' End of file" & vbCrLf

        EncodeData = TempString

    End Function

    ''' <summary>
    ''' Clears DataIDs, then rebuilds it from DI: records. It returns False without changing isValid
    ''' when Begin: or End: is missing, and True once all records parse. If any step throws, it
    ''' returns the earlier isValid value and leaves the records parsed so far in the list.
    ''' </summary>
    Public Function DecodeData(ByVal FileData As String) As Boolean

        Dim rxool As Text.RegularExpressions.MatchCollection
        Dim rxoolBegin As Text.RegularExpressions.MatchCollection
        Dim rxoolEnd As Text.RegularExpressions.MatchCollection
        Dim NewSearchKey As String
        Dim PosEnd As Integer
        Dim PosBegin As Integer
        Dim DataLines() As String
        Dim DataLinesNdx As Integer
        Dim DataArray As String()
        Dim DataArrayNdx As Integer
        Dim DataIDNum As Integer
        Dim DataFirst As Integer
        Dim ValueArrayNdx As Integer
        Dim DataString As String
        Dim NewString As String
        Dim NewDataID As DataID
        Dim NewDataIDDef As DataIDDef

        Dim rxool2 As Text.RegularExpressions.MatchCollection

        Me.DataIDs.Clear()

        Try
            rxoolBegin = Text.RegularExpressions.Regex.Matches(FileData, "Begin:")
            rxoolEnd = Text.RegularExpressions.Regex.Matches(FileData, "End:")
            rxool = Text.RegularExpressions.Regex.Matches(FileData, "DI:")

            If rxoolBegin.Count = 0 Or rxoolEnd.Count = 0 Then
                FileData = ""
                Return False
            End If

            If rxoolBegin.Count > 0 Then
                ' The header includes every comment line that comes before the first Begin:.
                Me.FileHeader = FileData.Substring(0, rxoolBegin(0).Index)
            End If

            If rxool.Count > 0 Then
                For DataLinesNdx = 0 To rxool.Count - 1
                    PosBegin = rxool(DataLinesNdx).Index + "DI:".Length
                    If DataLinesNdx < rxool.Count - 1 Then
                        PosEnd = rxool(DataLinesNdx + 1).Index
                    Else
                        ' The last record ends at the first End: anywhere in the file.
                        PosEnd = rxoolEnd(0).Index
                    End If

                    ' This uses the same slicing as PacFileDefObject.DecodeData: one character
                    ' before the next marker is left out, then CR and LF are removed.
                    NewSearchKey = FileData.Substring(PosBegin, PosEnd - PosBegin - 1).Trim
                    NewSearchKey = NewSearchKey.Replace(vbCr, "")
                    NewSearchKey = NewSearchKey.Replace(vbLf, "")

                    'Parse out the text before the label of this data id
                    rxool2 = Text.RegularExpressions.Regex.Matches(NewSearchKey, """")
                    ' Fields before the first quote are ID, IdUnit, IdUnit2 and IdArrayIdx. A
                    ' record with no quote, fewer than four such fields or a non-integer field
                    ' throws and ends the decode.
                    NewString = NewSearchKey.Substring(0, rxool2(0).Index)
                    DataArray = NewString.Split(CChar(","))
                    NewDataID = New DataID
                    NewDataID.DataID = CInt(DataArray(0).Trim)
                    NewDataID.IdUnit = CInt(DataArray(1).Trim)
                    NewDataID.IdUnit2 = CInt(DataArray(2).Trim)
                    NewDataID.IdArrayIdx = CInt(DataArray(3).Trim)
                    PosBegin = rxool2(0).Index + 1
                    PosEnd = rxool2(1).Index
                    ' The label is the text between the first and second quotes, so a label cannot
                    ' itself hold a quote.
                    NewDataID.IdLabel = NewSearchKey.Substring(PosBegin, PosEnd - PosBegin)

                    NewString = NewSearchKey.Substring(PosEnd + 1, NewSearchKey.Length - PosEnd - 1)

                    ' After the closing quote of the label, leading and trailing '=' and spaces
                    ' are cut, leaving only the value list.
                    NewString = NewString.Trim("="c, " "c).Trim
                    DataArray = NewString.Split(CChar(","))
                    For DataArrayNdx = 0 To DataArray.Length - 1
                        DataArray(DataArrayNdx) = DataArray(DataArrayNdx).Trim
                    Next

                    ' Elements are trimmed and rejoined with ", ", so " = 1,2 , 3" is stored as
                    ' "1, 2, 3"; a string value keeps its own quote characters.
                    NewString = Join(DataArray, ", ")
                    NewDataID.IdData = NewString

                    'Complete DataIDdef
                    NewDataIDDef = GetDataIDDef(NewDataID.DataID)
                    ' When no definition comes back, the entry keeps the DataIDDef defaults:
                    ' PType.Unknown, depth 0 and a range of 0 to 0.
                    If Not NewDataIDDef Is Nothing Then
                        NewDataID.DataDepth = NewDataIDDef.DataDepth
                        NewDataID.DataDepthKey = NewDataIDDef.DataDepthKey
                        NewDataID.DataMax = NewDataIDDef.DataMax
                        NewDataID.DataMin = NewDataIDDef.DataMin
                        NewDataID.DataType = NewDataIDDef.DataType
                        NewDataID.DataTypeDesc = NewDataIDDef.DataTypeDesc
                    End If
                    Me.DataIDs.Add(NewDataID)

                Next


            End If

            Me.isValid = True
            Return Me.isValid

        Catch ex As Exception
            Return Me.isValid
        End Try

    End Function

    ''' <summary>
    ''' Gives whole-value access by data ID and is the class's default property. Get returns the
    ''' first matching IdData with outer quotes and spaces stripped. An absent ID returns an empty
    ''' string, which looks the same as an empty value.
    ''' </summary>
    Default Public Property pdbNumS(ByVal DataID As Integer) As String
        Get
            Dim DataI As DataID

            For Each DataI In Me.DataIDs
                If DataI.DataID = DataID Then
                    Return DataI.IdData.Trim(""""c, " "c)
                End If
            Next

            Return ""

        End Get
        Set(ByVal Value As String)
            Dim DataI As DataID
            Dim isFound As Boolean = False

            For Each DataI In Me.DataIDs
                If DataI.DataID = DataID Then

                    ' Only entries typed Pstring get quotes, so a string entry whose definition
                    ' was not found is stored without them.
                    If DataI.DataType = DataIDDef.PType.Pstring Then
                        DataI.IdData = """" & Value & """"
                    Else
                        DataI.IdData = Value
                    End If
                    Me.isModified = True
                    isFound = True
                    Exit For
                End If
            Next
            If Not isFound Then
                ' An absent ID adds no entry; this console line is the only trace.
                Console.WriteLine("pdbNumS, DataID Not Found")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns one comma-separated element of IdData untrimmed and with any quotes, so after
    ''' DecodeData element 1 of "1, 2" is " 2". Stt is 0 on success and -1 when the ID is absent or
    ''' the index is past the end. A negative index passes the length test but throws on access,
    ''' which gives "" and -1.
    ''' </summary>
    Public Function GetPdbNumS(ByVal DataID As Integer, ByVal ArrIdx As Integer, ByRef Stt As Integer) As String
        Dim DataI As DataID
        Dim DataA() As String
        Dim RetVal As String = ""
        Dim ItemFound As Boolean

        ItemFound = False
        For Each DataI In Me.DataIDs
            If DataI.DataID = DataID Then
                DataA = DataI.IdData.Split(CChar(","))
                If DataA.Length - 1 >= ArrIdx Then
                    Stt = 0
                    Try
                        RetVal = DataA(ArrIdx)
                        ItemFound = True
                    Catch ex As Exception
                        RetVal = "" : Stt = -1
                    End Try
                Else
                    Stt = -1
                End If
                Exit For
            End If
        Next

        If Not ItemFound Then Stt = -1
        Return RetVal
    End Function
    ''' <summary>
    ''' Replaces one element of IdData and grows the list when ArrIdx is past the end. The new slots
    ''' are Nothing, which Join writes as empty, so setting index 3 of "1, 2" to x gives 1, 2,,"x".
    ''' Returns 0 or -1 like GetPdbNumS.
    ''' </summary>
    Public Function SetPdbNumS(ByVal DataID As Integer, ByVal ArrIdx As Integer, ByVal Value As String) As Integer
        Dim DataI As DataID
        Dim DataA() As String
        Dim RetVal As String = ""
        Dim Stt As Integer = 0
        Dim ItemFound As Boolean

        ItemFound = False
        For Each DataI In Me.DataIDs
            If DataI.DataID = DataID Then
                DataA = DataI.IdData.Split(CChar(","))
                ' ReDim Preserve to ArrIdx gives exactly ArrIdx+1 slots, so the loop body runs at
                ' most once.
                While Not DataA.Length - 1 >= ArrIdx
                    ReDim Preserve DataA(ArrIdx)
                End While
                Try
                    ' A value not starting with a quote is wrapped in quotes. An empty or Nothing
                    ' value throws here, which gives -1 and leaves IdData unchanged.
                    If Value.Substring(0, 1) <> """" Then Value = """" & Value & """"
                    DataA(ArrIdx) = Value
                    ' The join uses "," without a space; untouched elements still carry the
                    ' leading space from DecodeData's ", " join, so their spacing looks the same.
                    DataI.IdData = Join(DataA, ",")
                    ItemFound = True
                Catch ex As Exception
                    Stt = -1
                End Try
                Exit For
            End If
        Next
        If Not ItemFound Then
            Stt = -1
        End If
        Return Stt
    End Function
    ''' <summary>
    ''' Single.Parse accepts the space-padded elements DecodeData writes, read with a decimal point
    ''' whatever the culture. A quoted or non-numeric element
    ''' returns 0, the same as a stored 0.
    ''' </summary>
    Public Function GetPdbNum(ByVal DataID As Integer, ByVal ArrIdx As Integer, ByRef Stt As Integer) As Single
        Dim DataI As DataID
        Dim DataA() As String
        Dim RetVal As Single = 0.0
        Dim ItemFound As Boolean

        ItemFound = False
        For Each DataI In Me.DataIDs
            If DataI.DataID = DataID Then
                DataA = DataI.IdData.Split(CChar(","))
                If DataA.Length - 1 >= ArrIdx Then
                    Stt = 0
                    Try
                        RetVal = Single.Parse(DataA(ArrIdx), Globalization.CultureInfo.InvariantCulture)
                        ItemFound = True
                    Catch ex As Exception
                        RetVal = 0.0
                        Stt = -1
                    End Try
                Else
                    Stt = -1
                End If
                Exit For
            End If
        Next

        If Not ItemFound Then Stt = -1

        Return RetVal
    End Function
    ''' <summary>
    ''' Grows the list and reports status as SetPdbNumS does, but stores the number without quotes,
    ''' so 1.5 is written as 1.5. A call with an Integer argument binds to the Integer overload
    ''' instead.
    ''' </summary>
    Public Function SetPdbNum(ByVal DataID As Integer, ByVal ArrIdx As Integer, ByVal Value As Single) As Integer
        Dim DataI As DataID
        Dim DataA() As String
        Dim RetVal As Single = 0.0
        Dim Stt As Integer = 0
        Dim ItemFound As Boolean

        ItemFound = False
        For Each DataI In Me.DataIDs
            If DataI.DataID = DataID Then
                DataA = DataI.IdData.Split(CChar(","))
                While Not DataA.Length - 1 >= ArrIdx
                    ReDim Preserve DataA(ArrIdx)
                End While
                Try
                    ' Written with a decimal point whatever the culture, as the comma separates elements.
                    DataA(ArrIdx) = Value.ToString(Globalization.CultureInfo.InvariantCulture)
                    DataI.IdData = Join(DataA, ",")
                    ItemFound = True
                Catch ex As Exception
                    Stt = -1
                End Try
                Exit For
            End If
        Next

        If Not ItemFound Then Stt = -1

        Return Stt
    End Function
    ''' <summary>
    ''' Writes Value.ToString, so 12 becomes 12; growth, status and the unchanged isModified work as
    ''' in the Single form.
    ''' </summary>
    Public Function SetPdbNum(ByVal DataID As Integer, ByVal ArrIdx As Integer, ByVal Value As Integer) As Integer
        Dim DataI As DataID
        Dim DataA() As String
        Dim RetVal As Single = 0.0
        Dim Stt As Integer = 0
        Dim ItemFound As Boolean

        ItemFound = False
        For Each DataI In Me.DataIDs
            If DataI.DataID = DataID Then
                DataA = DataI.IdData.Split(CChar(","))
                While Not DataA.Length - 1 >= ArrIdx
                    ReDim Preserve DataA(ArrIdx)
                End While
                Try
                    DataA(ArrIdx) = Value.ToString
                    DataI.IdData = Join(DataA, ",")
                    ItemFound = True
                Catch ex As Exception
                    Stt = -1
                End Try
                Exit For
            End If
        Next

        If Not ItemFound Then Stt = -1

        Return Stt
    End Function
End Class

''' <summary>
''' Object containing a data ID
''' </summary>
''' <remarks></remarks>
Public Class DataID
    Inherits DataIDDef
    Public IdUnit As Integer 'axis, cart, motor, etc
    Public IdUnit2 As Integer 'axis, cart, motor, etc
    Public IdArrayIdx As Integer
    Public IdLabel As String
    ''' <summary>
    ''' Holds the comma-separated element list that DecodeData reads; string values include their
    ''' quote characters.
    ''' </summary>
    Public IdData As String

    ''' <summary>
    ''' Copies all five DataID fields and all seven inherited DataIDDef fields one by one. Strings
    ''' are immutable, so later changes to the copy's fields leave the original as it was.
    ''' </summary>
    Public Function Copy() As DataID
        Dim NewDataID As New DataID

        NewDataID.DataDepth = Me.DataDepth
        NewDataID.DataDepthKey = Me.DataDepthKey
        NewDataID.DataID = Me.DataID
        NewDataID.DataMax = Me.DataMax
        NewDataID.DataMin = Me.DataMin
        NewDataID.DataType = Me.DataType
        NewDataID.DataTypeDesc = Me.DataTypeDesc
        NewDataID.IdArrayIdx = Me.IdArrayIdx
        NewDataID.IdData = Me.IdData
        NewDataID.IdLabel = Me.IdLabel
        NewDataID.IdUnit = Me.IdUnit
        NewDataID.IdUnit2 = Me.IdUnit2

        Return NewDataID

    End Function

End Class

Public Class ControllerDef
    ''' <summary>
    ''' Backs isModified and is separate from controllerPAC.isModified, which the ControllerName
    ''' setter changes instead.
    ''' </summary>
    Private isMod As Boolean = False
    Public isLoaded As Boolean = False
    Public File As String = ""
    ''' <summary>
    ''' Holds the controller settings; the properties below read and write its entries by data ID
    ''' and return empty values until it is decoded.
    ''' </summary>
    Public controllerPAC As New PacFileObject

    Public RobotPacArray As New ArrayList
    Public CalibPacArray As New ArrayList

    ''' <summary>
    ''' The ComponentModel attributes give the category and description a PropertyGrid shows.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("1. Identity"), _
        System.ComponentModel.DescriptionAttribute("Modified"), _
        System.ComponentModel.DefaultValueAttribute(CInt(0))> _
    Property isModified() As Boolean
        Get
            Return Me.isMod
        End Get
        Set(ByVal Value As Boolean)
            Me.isMod = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("1. Identity"), _
    System.ComponentModel.DescriptionAttribute("Controller Name"), _
    System.ComponentModel.DefaultValueAttribute(CInt(0))> _
    Property ControllerName() As String
        Get
            ' Data ID 109 goes through the default property, so quotes are stripped on read and
            ' added on write when the entry is typed Pstring.
            Return Me.controllerPAC.pdbNumS(109) 'Network System Name
        End Get
        Set(ByVal Value As String)
            Me.controllerPAC.pdbNumS(109) = Value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("1. Identity"), _
        System.ComponentModel.DescriptionAttribute("Number of robots"), _
        System.ComponentModel.DefaultValueAttribute(CInt(0))> _
    Property NumOfRobots() As Integer
        Get
            Dim RobotCount As Integer
            Dim RobotTypes As String
            Dim RobotTypeNdx As Integer
            Dim RobotTypeArray() As String
            Try
                ' Counts the non-zero elements of data ID 116, so "1, 0, 2" gives 2. An empty
                ' value gives 0, and any element CInt cannot convert makes the whole count 0.
                RobotCount = 0
                RobotTypes = controllerPAC.pdbNumS(116)
                If RobotTypes.Length > 0 Then
                    RobotTypeArray = RobotTypes.Split(CChar(","))
                    For RobotTypeNdx = 0 To RobotTypeArray.Length - 1
                        If CInt(RobotTypeArray(RobotTypeNdx).Trim) <> 0 Then
                            RobotCount += 1
                        End If
                    Next
                    Return RobotCount
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute(CInt(0)), _
    System.ComponentModel.CategoryAttribute("2. Configuration"), _
        System.ComponentModel.DescriptionAttribute("Robot Types (116)")> _
    ReadOnly Property RobotTypes() As String
        Get
            ' Returns the raw list that NumOfRobots counts.
            Return Me.controllerPAC.pdbNumS(116)
        End Get
    End Property


End Class

Public Class RobotDef
    Public RobotType As Integer = 0
    ''' <summary>
    ''' Source of every property below; each one reads a single data ID through pdbNumS or
    ''' GetPdbNum.
    ''' </summary>
    Public RobotPAC As New PacFileObject
    Public CalibPAC As New PacFileObject
    Public MotorPacArray As New ArrayList
    Public isModified As Boolean = False
    Public RobotNum As Integer = 0


    <System.ComponentModel.CategoryAttribute("1. Identity"), _
    System.ComponentModel.DescriptionAttribute("Robot Name"), _
    System.ComponentModel.DefaultValueAttribute(CInt(0))> _
    Property RobotName() As String
        Get
            ' Data ID 2002 is read and written through the default property, with the same quote
            ' handling as ControllerName.
            Return Me.RobotPAC.pdbNumS(2002)
        End Get
        Set(ByVal Value As String)
            Me.RobotPAC.pdbNumS(2002) = Value
        End Set
    End Property

    <System.ComponentModel.DescriptionAttribute("Robot Number Of Axes"), _
    System.ComponentModel.DefaultValueAttribute(CInt(0)), _
    System.ComponentModel.CategoryAttribute("2. Configuration")> _
    ReadOnly Property NumberOfAxes() As String
        Get
            Return Me.RobotPAC.pdbNumS(2000) ' Robot Number Of Axes
        End Get
    End Property

    <System.ComponentModel.DescriptionAttribute("10008, Servo board configuration code"), _
        System.ComponentModel.DefaultValueAttribute(CInt(0)), _
        System.ComponentModel.CategoryAttribute("2. Configuration")> _
        Property ConfigurationCode() As Integer
        Get
            ' GetPdbNum's status is discarded, so a missing or non-numeric entry reads as 0. CInt
            ' rounds the Single to the nearest integer, sending halves to the even neighbour, so
            ' 2.5 gives 2.
            Return CInt(Me.RobotPAC.GetPdbNum(10008, 0, 0))
        End Get
        Set(ByVal Value As Integer)
            ' The Integer overload of SetPdbNum is used and its status is ignored; this path does
            ' not set RobotPAC.isModified.
            Me.RobotPAC.SetPdbNum(10008, 0, Value)
            If isConnected Then
                MessageBox.Show("This operation requires save and reboot of controller")
            End If
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("2. Configuration"), _
        System.ComponentModel.DescriptionAttribute("10020, Axis capability bitmask"), _
        System.ComponentModel.DefaultValueAttribute(CInt(0))> _
    ReadOnly Property AxisBitmask() As String
        Get
            ' Returns the whole element list as one string, with outer quotes and spaces stripped.
            Return Me.RobotPAC.pdbNumS(10020)
        End Get
    End Property

    <System.ComponentModel.DefaultValueAttribute(CInt(0)), _
        System.ComponentModel.CategoryAttribute("2. Configuration"), _
        System.ComponentModel.DescriptionAttribute("10025, Minor axis number (dual-loop)")> _
    ReadOnly Property MinorAxisNumber() As String
        Get
            Return Me.RobotPAC.pdbNumS(10025)
        End Get
    End Property

    <System.ComponentModel.DefaultValueAttribute(CInt(0)), _
        System.ComponentModel.DescriptionAttribute("10026, Encoder Channel Number"), _
        System.ComponentModel.CategoryAttribute("2. Configuration")> _
    ReadOnly Property EncoderChannelNumber() As String
        Get
            Return Me.RobotPAC.pdbNumS(10026)
        End Get
    End Property

    <System.ComponentModel.DefaultValueAttribute(CInt(0)), _
        System.ComponentModel.CategoryAttribute("2. Configuration"), _
        System.ComponentModel.DescriptionAttribute("10027, Encoder type")> _
    ReadOnly Property EncoderType() As String
        Get
            Return Me.RobotPAC.pdbNumS(10027)
        End Get

    End Property

    <System.ComponentModel.DefaultValueAttribute(CInt(0)), _
        System.ComponentModel.DescriptionAttribute("10028, Amplifier hardware channel number"), _
        System.ComponentModel.CategoryAttribute("2. Configuration")> _
    ReadOnly Property AmplifierChannel() As String
        Get
            Return Me.RobotPAC.pdbNumS(10028)
        End Get

    End Property
    <System.ComponentModel.DescriptionAttribute("10029, Amplifier Type"), _
    System.ComponentModel.DefaultValueAttribute(CInt(0)), _
    System.ComponentModel.CategoryAttribute("2. Configuration")> _
    ReadOnly Property AmplifierType() As String
        Get
            Return Me.RobotPAC.pdbNumS(10029)
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("2. Configuration"), _
    System.ComponentModel.DefaultValueAttribute(CInt(0)), _
    System.ComponentModel.DescriptionAttribute("10031, Axis number w/ encoder for motor commutation)")> _
    ReadOnly Property AxisNumberEncoderCommutation() As String
        Get
            Return Me.RobotPAC.pdbNumS(10031)
        End Get
    End Property



End Class
