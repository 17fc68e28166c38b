' Implements a composite status display: a title control along the top and a description control
' filling the space below it, with optional font scaling relative to size set points. Redraw is
' the hub. The constructor, size and font changes, the scaling setters and the title setter all
' call it to recompute fonts when Scalable is on, then lay out both children. Each public setter
' raises its own change event with EventArgs.Empty. Input, focus and feedback events from both
' children are passed to the control's own On* methods, so a host subscribed to this control also
' sees interaction with its parts.
Imports System.ComponentModel

Namespace lorraVex
''' <summary>
''' Borrows the toolbox image of the framework's PageSetupDialog type for this control.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(PageSetupDialog))> _
Public Class StatusBox
    Implements iScalable

    Public Event alignDescChanged As alignDescChangedEventHandler
    Public Event textTitleChanged As textTitleChangedEventHandler
    Public Event scaleHeightChanged As scaleHeightChangedEventHandler
    Public Event alignTitleChanged As alignTitleChangedEventHandler
    Public Event textDescChanged As textDescChangedEventHandler
    Public Event ScalableChanged As ScalableChangedEventHandler
    Public Event scaleWidthChanged As scaleWidthChangedEventHandler
    Public Event scaleFontSizeChanged As scaleFontSizeChangedEventHandler
    Public Event scaleRatioChanged As scaleRatioChangedEventHandler
    Public ttpMain As ToolTip
    ''' <summary>
    ''' Ratio applied to the title font size to get the description font size; only values from 0.01
    ''' to 10.0 are accepted.
    ''' </summary>
    Private dmRatio As Double = 0.5R
    Private bmScalable As Boolean = False
    ''' <summary>
    ''' Font size, in points, that the title gets when the control's size equals the scaleWidth ×
    ''' scaleHeight set point.
    ''' </summary>
    Private dmScaleFontSize As Double = 8.0R
    Private imScaleHeight As Integer = 80
    Private imScaleWidth As Integer = 80

    Public Sub New()
        MyBase.New()


        InitializeComponent()
        ' Double buffering, together with all painting in WM_PAINT and user painting, cuts flicker
        ' while Redraw moves and resizes the children.
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        UpdateStyles()

        ' Scalable is still False here, so this first call only lays out the title and
        ' description.
        Redraw()
    End Sub

#Region "Scaling Properties"

    <CategoryAttribute("Behavior"), _
    DescriptionAttribute("Defines whether the control's fonts will auto-scale.")> _
    Public Property Scalable() As Boolean Implements iScalable.Scalable
        Get
            Return bmScalable
        End Get
        Set(ByVal Value As Boolean)
            bmScalable = Value

            ' The event is raised before Redraw, so handlers run while the old fonts are still in
            ' place; the same order holds for the other scaling setters.
            RaiseEvent ScalableChanged(Me, EventArgs.Empty)

            Redraw()
        End Set
    End Property

    <CategoryAttribute("Behavior"), _
    DescriptionAttribute("Defines the font size set point to use for scaling the control.")> _
    Public Property scaleFontSize() As Double Implements iScalable.scaleFontSize
        Get
            Return dmScaleFontSize
        End Get
        Set(ByVal Value As Double)

            dmScaleFontSize = Value
            RaiseEvent scaleFontSizeChanged(Me, EventArgs.Empty)

            Redraw()
        End Set
    End Property

    <CategoryAttribute("Behavior"), _
    DescriptionAttribute("Defines the control width set point to use for scaling the control.")> _
    Public Property scaleWidth() As Integer Implements iScalable.scaleWidth
        Get
            Return imScaleWidth
        End Get
        Set(ByVal Value As Integer)

            imScaleWidth = Value
            RaiseEvent scaleWidthChanged(Me, EventArgs.Empty)

            Redraw()
        End Set
    End Property

    <CategoryAttribute("Behavior"), _
      DescriptionAttribute("Defines the control height set point to use for scaling the control.")> _
    Public Property scaleHeight() As Integer Implements iScalable.scaleHeight
        Get
            Return imScaleHeight
        End Get
        Set(ByVal Value As Integer)

            imScaleHeight = Value
            RaiseEvent scaleHeightChanged(Me, EventArgs.Empty)

            Redraw()
        End Set
    End Property

    <CategoryAttribute("Behavior"), _
    DescriptionAttribute("Font size multiplied by this factor will be the description text's font size.")> _
    Public Property scaleRatio() As Double
        Get
            Return dmRatio
        End Get
        Set(ByVal Value As Double)
            ' Both limits are accepted. An out-of-range value shows a warning, keeps the old
            ' ratio, and raises no event and no Redraw.
            If Value < 0.01 Or Value > 10.0 Then
                MessageBox.Show("A scaleRatio of " & Value & " is invalid. Value must be greater than 0.01 " & _
                    "and less than 10.0.", "Invalid Property", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Property
            End If
            dmRatio = Value
            RaiseEvent scaleRatioChanged(Me, EventArgs.Empty)
            Redraw()

        End Set
    End Property

#End Region

    <CategoryAttribute("Appearance"), _
    DescriptionAttribute("Defines the vertical and horizontal alignment of the title text bar.")> _
    Public Property alignTitle() As System.Drawing.ContentAlignment
        Get
            Return Me.lblTitle.TextAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            ' Alignment does not change layout, so this setter, alignDesc and textDesc skip
            ' Redraw.
            lblTitle.TextAlign = Value
            RaiseEvent alignTitleChanged(Me, EventArgs.Empty)
        End Set
    End Property

    <CategoryAttribute("Appearance"), _
    DescriptionAttribute("Defines the horizontal alignment of the description text bar.")> _
    Public Property alignDesc() As System.Windows.Forms.HorizontalAlignment
        Get
            Return txtDesc.TextAlign
        End Get
        Set(ByVal Value As System.Windows.Forms.HorizontalAlignment)
            txtDesc.TextAlign = Value
            RaiseEvent alignDescChanged(Me, EventArgs.Empty)
        End Set
    End Property

    <CategoryAttribute("Data"), _
    DescriptionAttribute("Sets the top-side title's text.")> _
    Public Property textTitle() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
            ' Redraw runs before the event because an empty or non-empty title decides whether the
            ' title is shown and where the description starts.
            Redraw()
            RaiseEvent textTitleChanged(Me, EventArgs.Empty)
        End Set
    End Property

    <CategoryAttribute("Data"), _
    DescriptionAttribute("Sets the bottom-side description's text.")> _
    Public Property textDesc() As String
        Get
            Return txtDesc.Text
        End Get
        Set(ByVal Value As String)
            txtDesc.Text = Value
            RaiseEvent textDescChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Private Sub Redraw()
        Dim dmTextSize, dmScale As Double
        ' The control's own Font supplies the face name and style for the new child fonts; the
        ' clone is disposed once both fonts are built.
        Dim fnTemp As Font = DirectCast(Font.Clone(), Font)

        If Scalable Then
            ' The scale factor is the mean of the width and height ratios to the set points. For
            ' example, 160×120 against 80×80 gives (2 + 1.5) / 2 = 1.75, so a set-point size of 8
            ' gives a 14 pt title.
            dmScale = (Me.Width / Me.imScaleWidth + Me.Height / Me.imScaleHeight) / 2.0R

            dmTextSize = dmScale * CSng(Me.dmScaleFontSize)
            ' Sizes below 2 points are raised to 2, so a very small control still gets a usable
            ' font.
            If dmTextSize < 2 Then
                dmTextSize = 2
            End If

            Me.lblTitle.Font = New Font(fnTemp.Name, CSng(dmTextSize), fnTemp.Style)
            ' The description size comes from the already clamped title size. With a 14 pt title
            ' and a 0.5 ratio it is 7 pt, and it is clamped to 2 again.
            dmTextSize *= Me.scaleRatio
            If dmTextSize < 2 Then
                dmTextSize = 2
            End If
            Me.txtDesc.Font = New Font(fnTemp.Name, CSng(dmTextSize), fnTemp.Style)
        End If
        fnTemp.Dispose()

        Dim imHeight As Integer
        ' Toggling AutoSize measures the label height for the current font before the
        ' description is placed under it. Turning it off again lets the width be stretched to the
        ' client width.
        lblTitle.AutoSize = True
        imHeight = lblTitle.Height
        lblTitle.AutoSize = False
        lblTitle.Height = imHeight
        lblTitle.Top = 0

        lblTitle.Left = 0
        ' An empty title hides the title control and lets the description take the full client
        ' height from the top.
        If textTitle = "" Then
            lblTitle.Visible = False
            txtDesc.Top = 0
            txtDesc.Height = ClientRectangle.Height
        Else
            lblTitle.Visible = True
            txtDesc.Top = lblTitle.Height + lblTitle.Top
            txtDesc.Left = 0
        End If

        lblTitle.Width = ClientRectangle.Width
        txtDesc.Width = ClientRectangle.Width
        ' The description fills the height left under the title. Math.Abs keeps the value
        ' non-negative when the title is taller than the client area.
        txtDesc.Height = Math.Abs(ClientRectangle.Height - txtDesc.Top)

    End Sub

    ''' <summary>
    ''' Any resize recomputes the scaled fonts and the child layout.
    ''' </summary>
    Private Sub statusBase_Resize(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles MyBase.Resize
        Me.Redraw()
    End Sub

    Private Sub statusBase_BackColorChanged(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles MyBase.BackColorChanged
        ' Only the description control takes the back colour; the title control is left as it is.
        txtDesc.BackColor = BackColor
    End Sub

    Private Sub statusBase_ForeColorChanged(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles MyBase.ForeColorChanged
        lblTitle.ForeColor = Me.ForeColor
        txtDesc.ForeColor = Me.ForeColor
    End Sub

    ''' <summary>
    ''' A new base font changes both the face used for scaling and the measured title height, so a
    ''' full Redraw is needed.
    ''' </summary>
    Private Sub statusBase_FontChanged(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles MyBase.FontChanged
        Me.Redraw()
    End Sub

    Private Sub statusBase_CursorChanged(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles MyBase.CursorChanged
        lblTitle.Cursor = Me.Cursor
        txtDesc.Cursor = Me.Cursor
    End Sub


    ''' <summary>
    ''' Clicks on either child are reported as clicks on this control. The sender is dropped, so
    ''' handlers see this control as the source.
    ''' </summary>
    Private Sub controlsClick(ByVal eventSender As Object, ByVal eArgs As EventArgs) Handles txtDesc.Click, lblTitle.Click
        MyBase.OnClick(eArgs)
    End Sub

    Private Sub controlsMouseDown(ByVal oSender As Object, ByVal eArgs As System.Windows.Forms.MouseEventArgs) Handles txtDesc.MouseDown, lblTitle.MouseDown
        ' Mouse arguments are passed on unchanged, so their coordinates are relative to the child
        ' that raised them, not to this control.
        MyBase.OnMouseDown(eArgs)
    End Sub

    Private Sub controlsMouseHover(ByVal oSender As Object, ByVal eArgs As System.EventArgs) Handles txtDesc.MouseHover, lblTitle.MouseHover
        MyBase.OnMouseHover(eArgs)
    End Sub

    Private Sub controlsMouseMove(ByVal oSender As Object, ByVal eArgs As System.Windows.Forms.MouseEventArgs) Handles txtDesc.MouseMove, lblTitle.MouseMove
        MyBase.OnMouseMove(eArgs)
    End Sub

    Private Sub controlsMouseUp(ByVal oSender As Object, ByVal eArgs As System.Windows.Forms.MouseEventArgs) Handles txtDesc.MouseUp, lblTitle.MouseUp
        MyBase.OnMouseUp(eArgs)
    End Sub

    Private Sub controlsMouseWheel(ByVal oSender As Object, ByVal eArgs As System.Windows.Forms.MouseEventArgs) Handles txtDesc.MouseWheel, lblTitle.MouseWheel
        MyBase.OnMouseWheel(eArgs)
    End Sub

    Private Sub controlsChangeUICues(ByVal oSender As Object, ByVal eArgs As System.Windows.Forms.UICuesEventArgs) Handles txtDesc.ChangeUICues, lblTitle.ChangeUICues
        MyBase.OnChangeUICues(eArgs)
    End Sub

    Private Sub controlsDoubleClick(ByVal oSender As Object, ByVal eArgs As System.EventArgs) Handles txtDesc.DoubleClick, lblTitle.DoubleClick
        MyBase.OnDoubleClick(eArgs)
    End Sub

    Private Sub controlsGiveFeedback(ByVal oSender As Object, ByVal eArgs As System.Windows.Forms.GiveFeedbackEventArgs) Handles txtDesc.GiveFeedback, lblTitle.GiveFeedback
        MyBase.OnGiveFeedback(eArgs)
    End Sub

    Private Sub controlsGotFocus(ByVal oSender As Object, ByVal eArgs As System.EventArgs) Handles txtDesc.GotFocus, lblTitle.GotFocus
        ' Focus changes on either child are reported as focus changes on this control itself.
        MyBase.OnGotFocus(eArgs)
    End Sub

    Private Sub controlsLostFocus(ByVal oSender As Object, ByVal eArgs As System.EventArgs) Handles txtDesc.LostFocus, lblTitle.LostFocus
        MyBase.OnLostFocus(eArgs)
    End Sub

    ''' <summary>
    ''' All nine delegates have the standard sender-and-EventArgs signature; each one types the
    ''' matching property-change event declared at the top of the class.
    ''' </summary>
    Public Delegate Sub ScalableChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub alignDescChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub alignTitleChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub scaleFontSizeChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub scaleHeightChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub scaleRatioChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub scaleWidthChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub textDescChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

    Public Delegate Sub textTitleChangedEventHandler(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

End Class
End Namespace
