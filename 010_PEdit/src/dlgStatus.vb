''' <summary>
''' Shows a status message, which callers push into its label through the write-only SetStatus.
''' </summary>
Public Class dlgStatus
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    WriteOnly Property SetStatus() As String
        Set(ByVal Value As String)
            lblStatus.Text = Value
        End Set
    End Property
End Class
