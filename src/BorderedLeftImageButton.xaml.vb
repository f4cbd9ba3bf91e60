' A WPF user control that works as a clickable button showing an image beside a caption.
' SetEnabled stores the state, dims both parts to half opacity when disabled and raises
' BtnDisabled. The mouse handlers share that state with a press flag: entering picks the enabled
' or disabled tooltip and shows a hover tint only when enabled, pressing bolds the caption and
' tints the border, and releasing raises Click only if the press began here. Visibility changes
' are passed on through BtnVisiblityChanged.
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class LeftImageButton
    Implements KHBtn


    Public Event Click(sender As Object, e As RoutedEventArgs)
    ''' <summary>
    ''' Holds the inverse of the last SetEnabled argument; starting False means a new button is
    ''' enabled, and it gates hover tinting, pressing and clicking.
    ''' </summary>
    Dim mbIsDisabled As Boolean = False
    Dim msDisabledTooltip As String
    Dim msEnabledTooltip As String
    ''' <summary>
    ''' Set by a press and cleared when the pointer leaves, so a release counts as a click only if
    ''' the press started here and the pointer never left in between.
    ''' </summary>
    Dim mbMouseDownOnMe As Boolean

    Public Property EnabledToolTip As String
        Get
            Return msEnabledTooltip
        End Get
        Set
            msEnabledTooltip = Value
        End Set
    End Property
    Public Property DisabledTooltip As String
        Get
            Return msDisabledTooltip
        End Get
        Set
            msDisabledTooltip = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag is set before the opacity change, so the state still updates if the visuals throw;
    ''' BtnDisabled is raised for enabling as well as disabling.
    ''' </summary>
    Public Sub SetEnabled(bValue As Boolean)
        mbIsDisabled = Not bValue

        Try
            If bValue = True Then
                imgIcon.Opacity = 1
                lblCaption.Opacity = 1
            Else
                imgIcon.Opacity = 0.5
                lblCaption.Opacity = 0.5
            End If
        Catch ex As Exception

        End Try

        RaiseEvent BtnDisabled(Me)
    End Sub

    ''' <summary>
    ''' The image and caption properties swallow exceptions: getters fall back to 0, Nothing or "",
    ''' and setters leave the value unchanged.
    ''' </summary>
    Public Property ImageWidth As Double
        Get
            Try
                Return imgIcon.Width
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(value As Double)
            Try
                imgIcon.Width = value
            Catch ex As Exception
                'nothing
            End Try
        End Set
    End Property
    Public Property ImageHeight As Double
        Get
            Try
                Return imgIcon.Height
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(value As Double)
            Try
                imgIcon.Height = value
            Catch ex As Exception
                'nothing
            End Try
        End Set
    End Property
    Public Property ImageSource As Windows.Media.ImageSource
        Get
            Try
                Return imgIcon.Source
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(value As Windows.Media.ImageSource)
            Try
                imgIcon.Source = value
            Catch ex As Exception
                'nothing
            End Try
        End Set
    End Property
    Public Property Caption As String
        Get
            Try
                Return lblCaption.Text.ToString
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(value As String)
            Try

                ' Nothing and the empty string both store "", so the Caption getter never returns
                ' Nothing.
                If value Is Nothing Then
                    lblCaption.Text = ""
                Else
                    If String.IsNullOrEmpty(value) Then
                        lblCaption.Text = ""
                    Else
                        lblCaption.Text = value
                    End If
                End If

            Catch ex As Exception
                'nothing
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The tooltip is chosen on every entry, so changes to either tooltip property show on the next
    ''' hover; a null or empty text clears the tooltip. A disabled button gets no hover tint.
    ''' </summary>
    Private Sub GridMouseEnter(sender As Object, e As Input.MouseEventArgs)
        Try


            If mbIsDisabled = False Then

                bdrBtn.Background = System.Windows.Media.Brushes.AliceBlue

                If msEnabledTooltip Is Nothing Then
                    Me.ToolTip = Nothing
                Else
                    If String.IsNullOrEmpty(msEnabledTooltip) Then
                        Me.ToolTip = Nothing
                    Else
                        Me.ToolTip = msEnabledTooltip
                    End If
                End If

            Else
                If msDisabledTooltip Is Nothing Then
                    Me.ToolTip = Nothing
                Else
                    If String.IsNullOrEmpty(msDisabledTooltip) Then
                        Me.ToolTip = Nothing
                    Else
                        Me.ToolTip = msDisabledTooltip
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clearing the flag here means leaving, coming back and then releasing the button does not
    ''' raise Click.
    ''' </summary>
    Private Sub GridMouseLeave(sender As Object, e As Input.MouseEventArgs)
        mbMouseDownOnMe = False
        Try
            bdrBtn.Background = System.Windows.Media.Brushes.Transparent
            lblCaption.FontWeight = FontWeights.Normal
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Grid_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If mbIsDisabled Then Exit Sub
        Try
            lblCaption.FontWeight = FontWeights.Bold
            ' Pressed tint, shown only while enabled and replaced by transparent on leave.
            bdrBtn.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE0E8FF")
        Catch ex As Exception

        End Try
        mbMouseDownOnMe = True

    End Sub

    Private Sub Grid_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If mbMouseDownOnMe = False Then Exit Sub
        If mbIsDisabled Then Exit Sub
        Try

            ' A right-button release returns before the event is marked handled, and the caption
            ' stays bold until the pointer leaves.
            If e.ChangedButton = Input.MouseButton.Right Then Exit Sub

            ' Marks the routed MouseUp handled so it is not handled again further up the tree.
            e.Handled = True
            lblCaption.FontWeight = FontWeights.Normal

            ' The Click arguments reuse the mouse event's routed event and source.
            RaiseEvent Click(Me, New RoutedEventArgs(e.RoutedEvent, e.Source))
        Catch ex As Exception

        End Try

    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' NewValue must convert to Boolean: True maps to Visible and False to Collapsed, and sender is
    ''' passed on as the button.
    ''' </summary>
    Private Sub MyVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        'the whole point of this is to notify the container this user control is in of the change
        RaiseEvent BtnVisiblityChanged(sender, If(CBool(e.NewValue), Visibility.Visible, Visibility.Collapsed))
    End Sub

    ''' <summary>
    ''' These events fulfil KHBtn so a container can react to enabling and visibility changes
    ''' without knowing this type.
    ''' </summary>
    Public Event BtnDisabled(oBtn As Object) Implements KHBtn.BtnDisabled
    Public Event BtnVisiblityChanged(oBtn As Object, oVis As Visibility) Implements KHBtn.BtnVisiblityChanged
End Class
