' A user control that shows one data type as a row with a check box, a colour swatch, a
' description label and a value label. The owner assigns an index through DataTypeIndex and writes
' the display text and colour through write-only properties. Any change to the check box raises
' CheckBoxClicked carrying that index, so one handler can serve many rows.
Option Strict On
Option Explicit On 
Public Class DataType

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This index is zero until DataTypeIndex is set, so rows left unset all report zero.
    ''' </summary>
    Private DataTypeIdx As Int32

    Public Event CheckBoxClicked(ByVal CheckBoxIndex As Int32, ByVal e As System.EventArgs)

    Public Property CheckBoxState() As Boolean
        Get
            Return Me.chkState.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.chkState.Checked = Value
        End Set
    End Property
    Public WriteOnly Property CheckBoxColor() As Color
        Set(ByVal Value As Color)
            Me.pnlColor.BackColor = Value
        End Set
    End Property
    Public WriteOnly Property DataTypeDescription() As String
        Set(ByVal Value As String)
            Me.lblDataType.Text = Value
        End Set
    End Property
    Public WriteOnly Property DataTypeValue() As String
        Set(ByVal Value As String)
            Me.lblValue.Text = Value
        End Set
    End Property
    Public Property DataTypeIndex() As Int32
        Get
            Return Me.DataTypeIdx
        End Get
        Set(ByVal Value As Int32)
            Me.DataTypeIdx = Value
        End Set
    End Property
    ''' <summary>
    ''' This handler handles CheckedChanged rather than Click, so setting CheckBoxState in code also
    ''' raises CheckBoxClicked. Assigning the value the box already has raises nothing.
    ''' </summary>
    Private Sub chkState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkState.CheckedChanged
        RaiseEvent CheckBoxClicked(Me.DataTypeIdx, e)
    End Sub
End Class
