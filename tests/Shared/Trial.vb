Imports Microsoft.Win32

''' <summary>
''' Sets the licence trial's start in the tests' own registry (tests/test.runsettings), so a test starts
''' behind a running or an expired trial without a key.
''' </summary>
Public Module Trial
    ' The trial's start date as the code stores it: each character of the date's text moved up by two.
    Public Sub StoreTrialStart(ByVal started As Date)
        Registry.ClassesRoot.DeleteSubKeyTree("MelviNex", False)
        Dim stored As String = ""
        For Each c As Char In CStr(started)
            stored &= Chr(Asc(c) + 2)
        Next
        Registry.ClassesRoot.CreateSubKey("System.Options").SetValue("bios", stored)
    End Sub
End Module
