' Stands in for Actipro Wizard (ActiproSoftware.Wizard): pages shown one at a time with Back, Next, Finish and Cancel.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace ActiproSoftware.Wizard

    Public Enum WizardButtonEnabledDefault
        [Default]
        [True]
        [False]
    End Enum

    Public Enum WizardPageSequenceType
        Linear
    End Enum

    Public Class WindowsClassicWizardRenderer
        Public WizardInteriorPageHeaderDefaultImage As Image
    End Class

    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of WizardPage)

        Private mOwner As Wizard

        Friend Sub New(ByVal owner As Wizard)
            mOwner = owner
        End Sub

        Public Sub AddRange(ByVal pages() As WizardPage)
            For Each p As WizardPage In pages
                Add(p)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WizardPage)
            MyBase.InsertItem(index, item)
            item.Wizard = mOwner
            item.Visible = False
            mOwner.Controls.Add(item)
            If mOwner.SelectedPage Is Nothing Then mOwner.SelectedPage = item
        End Sub
    End Class

    Public Class WizardPage
        Inherits Panel

        Friend Wizard As Wizard
        Private mNext As WizardButtonEnabledDefault = WizardButtonEnabledDefault.Default
        Private mFinish As WizardButtonEnabledDefault = WizardButtonEnabledDefault.Default
        Private mCancel As WizardButtonEnabledDefault = WizardButtonEnabledDefault.Default
        Private mCancelVisible As Boolean = True
        ''' <summary>
        ''' HelpButtonVisible is stored but never read in this stub, which has no Help button, while
        ''' the real wizard shows or hides its Help button by this setting.
        ''' </summary>
        Public HelpButtonVisible As Boolean = True
        Public IsInteriorPage As Boolean = True
        Public PageCaption As String = ""
        Public PageDescription As String = ""
        Public PageTitleBarText As String = ""

        Public Property NextButtonEnabled() As WizardButtonEnabledDefault
            Get
                Return mNext
            End Get
            Set(ByVal Value As WizardButtonEnabledDefault)
                mNext = Value
                If Wizard IsNot Nothing Then Wizard.UpdateButtons()
            End Set
        End Property

        Public Property FinishButtonEnabled() As WizardButtonEnabledDefault
            Get
                Return mFinish
            End Get
            Set(ByVal Value As WizardButtonEnabledDefault)
                mFinish = Value
                If Wizard IsNot Nothing Then Wizard.UpdateButtons()
            End Set
        End Property

        Public Property CancelButtonEnabled() As WizardButtonEnabledDefault
            Get
                Return mCancel
            End Get
            Set(ByVal Value As WizardButtonEnabledDefault)
                mCancel = Value
                If Wizard IsNot Nothing Then Wizard.UpdateButtons()
            End Set
        End Property

        Public Property CancelButtonVisible() As Boolean
            Get
                Return mCancelVisible
            End Get
            Set(ByVal Value As Boolean)
                mCancelVisible = Value
                If Wizard IsNot Nothing Then Wizard.UpdateButtons()
            End Set
        End Property
    End Class

    Public Class WizardWelcomePage
        Inherits WizardPage

        Public WatermarkImage As Image

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If WatermarkImage IsNot Nothing Then e.Graphics.DrawImage(WatermarkImage, 0, 0, 164, Height)
        End Sub
    End Class

    Public Class Wizard
        Inherits Control
        Implements ISupportInitialize

        Public Event SelectionChanged As EventHandler
        Public Event CancelButtonClick As EventHandler
        Public Event FinishButtonClick As EventHandler

        Public PageSequenceType As WizardPageSequenceType = WizardPageSequenceType.Linear
        Public Renderer As New WindowsClassicWizardRenderer
        Private mPages As WizardPageCollection
        Private mSelected As WizardPage
        Private WithEvents btnBack, btnNext, btnFinish, btnCancel As Button

        Public Sub New()
            mPages = New WizardPageCollection(Me)
            btnBack = AddButton("< Back")
            btnNext = AddButton("Next >")
            btnFinish = AddButton("Finish")
            btnCancel = AddButton("Cancel")
            Controls.AddRange(New Control() {btnBack, btnNext, btnFinish, btnCancel})
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Private Function AddButton(ByVal caption As String) As Button
            Dim b As New Button
            b.Text = caption
            b.Size = New Size(75, 23)
            Return b
        End Function

        Public ReadOnly Property Pages() As WizardPageCollection
            Get
                Return mPages
            End Get
        End Property

        Public Property SelectedPage() As WizardPage
            Get
                Return mSelected
            End Get
            Set(ByVal Value As WizardPage)
                If Value Is mSelected Then Return
                If mSelected IsNot Nothing Then mSelected.Visible = False
                mSelected = Value
                If mSelected IsNot Nothing Then
                    mSelected.Visible = True
                    mSelected.BringToFront()
                End If
                UpdateButtons()
                Invalidate()
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub UpdateButtons()
            Dim i As Integer = mPages.IndexOf(mSelected)
            Dim last As Integer = mPages.Count - 1
            btnBack.Enabled = i > 0
            If mSelected Is Nothing Then Return
            btnNext.Enabled = IsOn(mSelected.NextButtonEnabled, i < last)
            btnFinish.Enabled = IsOn(mSelected.FinishButtonEnabled, i = last)
            btnCancel.Enabled = IsOn(mSelected.CancelButtonEnabled, True)
            btnCancel.Visible = mSelected.CancelButtonVisible
        End Sub

        Private Function IsOn(ByVal setting As WizardButtonEnabledDefault, ByVal byDefault As Boolean) As Boolean
            If setting = WizardButtonEnabledDefault.Default Then Return byDefault
            Return setting = WizardButtonEnabledDefault.True
        End Function

        Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
            SelectedPage = mPages(mPages.IndexOf(mSelected) - 1)
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
            SelectedPage = mPages(mPages.IndexOf(mSelected) + 1)
        End Sub

        Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click
            RaiseEvent FinishButtonClick(Me, EventArgs.Empty)
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            RaiseEvent CancelButtonClick(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim x As Integer = Width - 10
            For Each b As Button In New Button() {btnCancel, btnFinish, btnNext, btnBack}
                x -= b.Width
                b.Location = New Point(x, Height - b.Height - 8)
                If b IsNot btnNext Then x -= 8
            Next
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, Height - 40, Width, Height - 40)
            If mSelected Is Nothing OrElse Not mSelected.IsInteriorPage Then Return
            e.Graphics.FillRectangle(SystemBrushes.Window, 0, 0, Width, 60)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, 60, Width, 60)
            Using bold As New Font(Font, FontStyle.Bold)
                e.Graphics.DrawString(mSelected.PageCaption, bold, SystemBrushes.WindowText, 20, 12)
            End Using
            e.Graphics.DrawString(mSelected.PageDescription, Font, SystemBrushes.WindowText, 40, 32)
            If Renderer.WizardInteriorPageHeaderDefaultImage IsNot Nothing Then
                e.Graphics.DrawImage(Renderer.WizardInteriorPageHeaderDefaultImage, Width - 60, 4, 52, 52)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            UpdateButtons()
        End Sub
    End Class

End Namespace
