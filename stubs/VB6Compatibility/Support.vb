' Stands in for VB6.Format of Microsoft.VisualBasic.Compatibility; Microsoft.VisualBasic's Format does the work.
' VB6 styles such as "#####E+##" give scientific form with "#" exponent digits, which .NET reads as literal
' text, so those digits are handed on as one "0" (an exponent of at least one digit).
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Text.RegularExpressions.Regex.Replace(Style, "([Ee][+-])#+", "${1}0"))
        End Function

    End Module

End Namespace
