Imports System.ComponentModel
''' <summary>
''' Users cannot edit the text; code sets it through the public txtView.
''' </summary>
Public Class QuickView
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


End Class
