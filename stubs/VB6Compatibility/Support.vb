' Stands in for VB6.Format of Microsoft.VisualBasic.Compatibility; Microsoft.VisualBasic's Format does the work.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style)
        End Function

    End Module

End Namespace
