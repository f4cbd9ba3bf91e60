' Code-behind for a WPF control that shows an icon and a caption inside a border and acts as a
' button with its own enabled state, hover and pressed looks, and a Click event. SetEnabled stores
' the state in mbIsDisabled, which the mouse handlers read: entering picks the highlight and
' tooltip, pressing shows a pressed look and records the press, and releasing raises Click only
' for a press that began here. Leaving clears the press and the styling. Through KHBtn it also
' tells listeners about enable calls and visibility changes.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Public Class ImageCaptionButton
    Implements KHBtn

    Public Event Click(sender As Object, e As RoutedEventArgs)
    ''' <summary>
    ''' Set only by SetEnabled; read by the mouse handlers to block the pressed look and Click and
    ''' to choose the tooltip.
    ''' </summary>
    Private mbIsDisabled As Boolean = False
    Private msDisabledTooltip As String
    Private msEnabledTooltip As String

    Public Property EnabledToolTip As String
        Get
            Return msEnabledTooltip
        End Get
        Set(value As String)
            msEnabledTooltip = value
        End Set
    End Property

    Public Property DisabledTooltip As String
        Get
            Return msDisabledTooltip
        End Get
        Set(value As String)
            msDisabledTooltip = value
        End Set
    End Property


    ''' <summary>
    ''' Dims the icon and caption to half opacity when disabled. BtnDisabled is raised on every
    ''' call, whether enabling or disabling, so listeners must check the state themselves.
    ''' </summary>
    Public Sub SetEnabled(bValue As Boolean)
        mbIsDisabled = Not bValue
        Try
            If bValue Then
                Me.imgIcon.Opacity = 1.0
                Me.lblCaption.Opacity = 1.0
            Else
                Me.imgIcon.Opacity = 0.5
                Me.lblCaption.Opacity = 0.5
            End If
        Catch
        End Try
        RaiseEvent BtnDisabled(Me)
    End Sub

    Public Property ImageWidth As Double
        Get
            ' Falls back to 0 if reading the image fails; the setter likewise ignores failures.
            Try
                Return Me.imgIcon.Width
            Catch
                Return 0
            End Try
        End Get

        Set(value As Double)
            Try
                Me.imgIcon.Width = value

            Catch

            End Try
        End Set
    End Property

    Public Property ImageHeight As Double
        Get
            Try
                Return Me.imgIcon.Height
            Catch
                Return 0
            End Try
        End Get

        Set(value As Double)
            Try
                Me.imgIcon.Height = value

            Catch

            End Try
        End Set
    End Property

    Public Property ImageSource As System.Windows.Media.ImageSource
        Get
            Try
                Return Me.imgIcon.Source
            Catch
                Return Nothing
            End Try

        End Get
        Set(value As System.Windows.Media.ImageSource)
            Try
                Me.imgIcon.Source = value

            Catch

            End Try
        End Set
    End Property

    Public Property Caption As String
        Get
            Try
                Return Me.lblCaption.Text.ToString
            Catch
                Return ""
            End Try

        End Get
        Set(value As String)
            Try
                ' Nothing and empty both end up as an empty caption, so the getter never returns
                ' Nothing while the label is readable.
                If value Is Nothing Then
                    Me.lblCaption.Text = ""
                Else
                    If String.IsNullOrEmpty(value) Then
                        Me.lblCaption.Text = ""
                    Else
                        Me.lblCaption.Text = value
                    End If

                End If

            Catch

            End Try
        End Set
    End Property

    Private Sub GridMouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)

        Try

            ' When enabled, shows the AliceBlue hover highlight. When disabled, there is no
            ' highlight but the disabled tooltip still shows. A Nothing or empty tooltip string
            ' clears ToolTip, so no empty tooltip pops up.
            If mbIsDisabled = False Then
                Me.bdrBtn.Background = System.Windows.Media.Brushes.AliceBlue
                If Me.EnabledToolTip Is Nothing Then
                    Me.ToolTip = Nothing
                Else
                    If String.IsNullOrEmpty(Me.EnabledToolTip) Then
                        Me.ToolTip = Nothing
                    Else
                        Me.ToolTip = Me.EnabledToolTip
                    End If

                End If
            Else
                If Me.DisabledTooltip Is Nothing Then
                    Me.ToolTip = Nothing
                Else
                    If String.IsNullOrEmpty(Me.DisabledTooltip) Then
                        Me.ToolTip = Nothing
                    Else
                        Me.ToolTip = Me.DisabledTooltip
                    End If

                End If
            End If

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' True only after a press that started on this control while it was enabled; leaving resets
    ''' it, so dragging off before releasing cancels the click.
    ''' </summary>
    Private mbMouseDownOnMe As Boolean

    Private Sub GridMouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)

        ' Reset first, outside the Try, so a failure in the styling below cannot leave a pending
        ' press.
        mbMouseDownOnMe = False

        Try
            Me.bdrBtn.Background = System.Windows.Media.Brushes.Transparent
            Me.lblCaption.FontWeight = FontWeights.Normal
        Catch

        End Try

    End Sub

    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)

        If mbIsDisabled = True Then Exit Sub

        Try
            Me.lblCaption.FontWeight = FontWeights.Bold
            ' Pressed look: bold caption plus a light blue background that stays until the pointer
            ' leaves.
            Me.bdrBtn.Background = New BrushConverter().ConvertFromString("#FFE0E8FF")

        Catch

        End Try

        mbMouseDownOnMe = True

    End Sub

    Private Sub Grid_MouseUp(sender As Object, e As MouseButtonEventArgs)
        ' A release counts only if the press began here; for example, pressing elsewhere and
        ' releasing over this button raises nothing.
        If mbMouseDownOnMe = False Then Exit Sub

        If mbIsDisabled = True Then Exit Sub


        Try


            ' A right-button release raises no Click and leaves the caption bold.
            If e.ChangedButton = MouseButton.Right Then Exit Sub

            Me.lblCaption.FontWeight = FontWeights.Normal

            ' Passes the mouse event's routed event and source on in a plain RoutedEventArgs.
            RaiseEvent Click(Me, New RoutedEventArgs(e.RoutedEvent, e.Source))

        Catch

        End Try


    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub MyVisibleChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs)
        ' The new value is read as a Boolean: True maps to Visible and False to Collapsed, so
        ' Hidden is never reported.
        RaiseEvent BtnVisiblityChanged(sender, If(CBool(e.NewValue), Visibility.Visible, Visibility.Collapsed))
    End Sub

    Public Event BtnDisabled(oBtn As Object) Implements KHBtn.BtnDisabled
    Public Event BtnVisiblityChanged(oBtn As Object, oVis As System.Windows.Visibility) Implements KHBtn.BtnVisiblityChanged
End Class
