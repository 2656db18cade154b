Imports System.Threading.Thread
Imports Microsoft.Win32

Public Module OptInfo

    '' Create key string from info
    Public Sub MakeKeyStr(ByVal Data As Byte(), ByRef KeyStr As String)

        '' Make key string from info
        Dim AuthKey As String
        Dim crc As Integer
        Dim i As Integer
        Dim NBytes As Integer

        NBytes = CInt(Data.Length / 4)
        For i = 0 To 2
            crc = crc_16_sub_array(Data, i * NBytes, (i + 1) * NBytes - 1)
            AuthKey = AuthKey & crc.ToString("X4") & "-"
        Next
        crc = crc_16_sub_array(Data, 3 * NBytes, Data.Length - 1)
        AuthKey = AuthKey & crc.ToString("X4")

        KeyStr = AuthKey

    End Sub

    '' Generate key string from selected info
    Private Function KeyInt(ByVal Sel As Integer, ByVal Version As Integer, ByRef KeyStr As String) As Integer
        Dim Info As Byte()
        Dim bret As Integer

        '' Retrieve info data
        bret = GetBinaryInfo1(Sel, Version, Info)
        If bret Then

            '' Create key string from info
            MakeKeyStr(Info, KeyStr)

        End If

        KeyInt = bret

    End Function

    '' Generate system ID key
    Public Function Key() As String
        Dim KeyStr As String
        Dim bret As Integer

        bret = KeyInt(1, 1, KeyStr)
        If bret = False Then Throw New Exception("Unable to read license info")

        Key = KeyStr

    End Function

    '' Validate authorization key and determine option bits
    Public Function GetOptBit(ByVal Pass As String, ByRef OptBit As Integer, ByRef Flags As Integer) As Integer
        Dim bret As Integer
        Dim Crc As Integer
        Dim i As Integer
        Dim info(10) As Byte
        Dim ipass As Integer
        Dim j As Integer
        Dim KeyStr As String
        Dim test As Byte
        Dim v(8) As Integer
        Dim w As Integer

        '' Unpack key string into a 66-bit value
        Crc = 1
        For i = 0 To 14
            j = (i * 5) \ 8
            w = (i * 5) - j * 8
            Do
                test = Asc(Mid(Pass, Crc, 1))
                Crc += 1
            Loop While test = 45
            If test >= 65 Then
                ipass = test - 65
            Else
                ipass = test - 24
            End If
            If ipass > 31 Then GoTo BadKey
            ipass = ipass << (11 - w)
            info(j) = info(j) Or (ipass >> 8)
            info(j + 1) = info(j + 1) Or (ipass And &HFF)
        Next

        '' First two bytes is an encrypted CRC
        Crc = CInt(info(0))
        Crc = Crc << 8
        Crc += info(1)

        '' decrypt the crc
        ipass = EncDec(Crc, True, info, 2, 7)

        '' generate a crc
        ipass = EncDec(48813, True, info, 2, 7)

        '' Validate the crc in the key and the last byte in key should be "S"
        If ipass <> Crc OrElse info(8) <> Asc("S") Then GoTo BadKey

        '' Search encryption data for a match using the default info and the info defined by the option 1's data
        For j = 1 To 100
            bret = KeyInt(j, 1, KeyStr)
            If bret = False Then
                Exit For
            End If
            v(0) = Val("&H" & Mid(KeyStr, 1, 2))
            v(1) = Val("&H" & Mid(KeyStr, 3, 2))
            v(2) = Val("&H" & Mid(KeyStr, 6, 2))
            v(3) = Val("&H" & Mid(KeyStr, 8, 2))
            v(4) = Val("&H" & Mid(KeyStr, 11, 2))
            v(5) = Val("&H" & Mid(KeyStr, 13, 2))
            v(6) = Val("&H" & Mid(KeyStr, 16, 2))
            v(7) = Val("&H" & Mid(KeyStr, 18, 2))
            If (info(2) = ((v(0) + v(4)) And &HFF)) And (info(3) = ((v(1) + v(5)) And &HFF)) And (info(4) = ((v(2) + v(6)) And &HFF)) And (info(5) = ((v(3) + v(7)) And &HFF)) Then GoTo KeyOk
        Next j

        '' No match found
        For j = 1 To 100
            bret = KeyInt(j, 0, KeyStr)
            If bret = False Then
                Exit For
            End If
            v(0) = Val("&H" & Mid(KeyStr, 1, 2))
            v(1) = Val("&H" & Mid(KeyStr, 3, 2))
            v(2) = Val("&H" & Mid(KeyStr, 6, 2))
            v(3) = Val("&H" & Mid(KeyStr, 8, 2))
            v(4) = Val("&H" & Mid(KeyStr, 11, 2))
            v(5) = Val("&H" & Mid(KeyStr, 13, 2))
            v(6) = Val("&H" & Mid(KeyStr, 16, 2))
            v(7) = Val("&H" & Mid(KeyStr, 18, 2))
            If (info(2) = ((v(0) + v(4)) And &HFF)) And (info(3) = ((v(1) + v(5)) And &HFF)) And (info(4) = ((v(2) + v(6)) And &HFF)) And (info(5) = ((v(3) + v(7)) And &HFF)) Then GoTo KeyOk
        Next j

BadKey:
        '' Keys don't match
        Sleep(1000)
        OptBit = -1
        Flags = 0
        GetOptBit = -1
        Exit Function

KeyOk:
        OptBit = info(6)
        Flags = info(7)
        GetOptBit = 0

    End Function

    Private Sub PutBinaryInfo2(ByVal Key1 As String, ByVal Key2 As String, ByVal Info() As Byte)
        Dim key As RegistryKey

        key = Registry.ClassesRoot.CreateSubKey(Key1)
        key.SetValue(Key2, Info)
        key.Close()

    End Sub

    Private Function GetBinaryInfo2(ByVal Key1 As String, ByVal Key2 As String, ByRef Info() As Byte) As Integer
        Dim key As RegistryKey

        key = Registry.ClassesRoot.OpenSubKey(Key1, False)
        If Not (key Is Nothing) Then
            Info = CType(key.GetValue(Key2), Byte())
            key.Close()
            GetBinaryInfo2 = True
        End If

    End Function

    ' Selected info from registry or system
    Public Function GetBinaryInfo1(ByVal Sel As Integer, ByVal Version As Integer, ByRef Info() As Byte) As Integer
        Dim count As Integer
        Dim key As RegistryKey
        Dim hashKey As RegistryKey
        Dim ret As Integer
        Dim SigningKey As Byte()
        Dim SubKeys() As String
        Dim Ticks As Long
        Dim KeyNames As String

        ' Look for signing hash info in registry
        key = Registry.LocalMachine.OpenSubKey("SYSTEM\WPA", False)
        If Not (key Is Nothing) Then
            SubKeys = key.GetSubKeyNames()
            For Each KeyNames In SubKeys
                If KeyNames.ToLower.StartsWith("signinghash") Then
                    count += 1
                    If count = Sel Then
                        hashKey = Registry.LocalMachine.OpenSubKey("SYSTEM\WPA\" & KeyNames, False)
                        Info = CType(hashKey.GetValue("SigningHashData"), Byte())
                        hashKey.Close()
                        key.Close()
                        GoTo GotInfo
                    End If
                End If
            Next
            key.Close()
        End If
        Info = Nothing
        If Sel <> 1 Then Return (ret)

GotInfo:
        ' Look for info in registry
        If Version = 0 Then
            ret = True
        Else
            ret = GetBinaryInfo2("DefaultInfo", "Data", SigningKey)
            If ret AndAlso SigningKey.Length > 6 Then
                ba_append(Info, SigningKey)
            Else

                ' Look for info in system
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion", False)
                SigningKey = CType(key.GetValue("DigitalProductId"), Byte())
                key.Close()

                ' Create and store new info
                Dim dnow As DateTime = Now
                Ticks = dnow.Ticks
                For count = 0 To 5
                    SigningKey(count) = CByte(Ticks And &HFF)
                    Ticks = Ticks >> 8
                Next

                ' Save new info
                PutBinaryInfo2("DefaultInfo", "Data", SigningKey)

                ' Retrieve new info
                ret = GetBinaryInfo2("DefaultInfo", "Data", SigningKey)
                If ret Then
                    ba_append(Info, SigningKey)
                End If

            End If
        End If

        Return (ret)

    End Function

    '' Update a CRC with one byte
    Private Function crc_16_1(ByVal c As Byte, ByVal accum As Integer) As Integer
        ' Note 1: c must be within 0 to 255 range
        ' Note 2: accum also must be within 0 to 65535 range
        ' uses standard CRC-16 Generator Polynomial
        Dim count As Integer
        Dim scramble As Byte
        For count = 0 To 7
            scramble = ((c Xor accum) And &H1)
            accum = accum >> 1
            If (scramble) Then
                accum = accum Xor &HA001
            End If
            c = c >> 1
        Next
        crc_16_1 = accum And &HFFFF
    End Function

    '' Calculate a CRC on a sub-array
    Private Function crc_16_sub_array(ByVal Data As Byte(), ByVal First As Integer, ByVal Last As Integer) As Integer
        Dim accum As Integer
        Dim i As Integer

        accum = 0
        For i = First To Last
            accum = crc_16_1(Data(i), accum)
        Next
        Return (accum)
    End Function

    '' (Un)scramble data
    Private Function EncDec(ByVal accum As Integer, ByVal bDec As Boolean, ByVal Data As Byte(), ByVal DataIndex1 As Integer, ByVal Length As Integer)
        Dim x As Byte
        Dim count As Integer

        For count = 0 To Length - 1
            x = Data(DataIndex1 + count)
            Data(DataIndex1 + count) = ToByte(x Xor accum)
            If bDec Then
                x = ToByte(x Xor accum)
            End If
            accum = crc_16_1(x, accum)
        Next

        EncDec = accum And &HFFFF
    End Function

    '' Convert int to byte
    Private Function ToByte(ByVal Num As Integer) As Byte
        Return (CByte(Num And &HFF))
    End Function

    '' Append on byte array
    Private Sub ba_append(ByRef old() As Byte, ByVal more() As Byte)
        Dim index1 As Integer
        Dim size1 As Integer
        Dim size2 As Integer

        ' If B is nothing
        If more Is Nothing Then
            ' Return A unchanged.
            Exit Sub
        End If

        ' Get sizes
        If Not (old Is Nothing) Then
            size1 = old.Length
        End If
        size2 = more.Length

        ' Collect components
        ReDim Preserve old(size1 + size2 - 1)
        For index1 = 0 To size2 - 1
            old(size1 + index1) = more(index1)
        Next
    End Sub

End Module
