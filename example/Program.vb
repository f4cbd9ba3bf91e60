' One window with a LeftImageButton and an ImageCaptionButton, as another program places them.
Module Program

    ''' <summary>
    ''' WPF needs the UI thread to be a single-threaded apartment, and creating the Window on any
    ''' other thread throws.
    ''' </summary>
    <STAThread>
    Sub Main()
        ' A blank grey square stands in for an icon.
        Dim oIcon As New DrawingImage(New GeometryDrawing(Brushes.Gray, Nothing, New RectangleGeometry(New Rect(0, 0, 16, 16))))
        Dim oBordered As New KHButtons.LeftImageButton With {.Caption = "Switch the other", .ImageSource = oIcon, .ImageWidth = 16, .ImageHeight = 16,
            .EnabledToolTip = "Disables or enables the button beside", .DisabledTooltip = "Disabled"}
        Dim oBorderless As New KHButtons.ImageCaptionButton With {.Caption = "Borderless", .ImageSource = oIcon, .ImageWidth = 16, .ImageHeight = 16,
            .EnabledToolTip = "Click me", .DisabledTooltip = "Switched off by the bordered button"}
        Dim oPanel As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(8)}
        oPanel.Children.Add(oBordered)
        oPanel.Children.Add(oBorderless)
        Dim oWindow As New Window With {.Title = "KHButtons example", .Content = oPanel, .SizeToContent = SizeToContent.WidthAndHeight}

        ' Holds the state last passed to the borderless button. It starts True, so the first click
        ' on the bordered button disables it and the second click enables it again.
        Dim bOtherEnabled As Boolean = True
        AddHandler oBordered.Click, Sub(sender, e)
                                        bOtherEnabled = Not bOtherEnabled
                                        ' Passes the toggled local flag rather than reading the
                                        ' button's own state, so any other SetEnabled call would
                                        ' put the two out of step.
                                        oBorderless.SetEnabled(bOtherEnabled)
                                    End Sub
        ' Each click overwrites the title with the current time, so only the latest click shows.
        AddHandler oBorderless.Click, Sub(sender, e) oWindow.Title = "ImageCaptionButton clicked at " & Now.ToLongTimeString()

        ' A container hears both kinds of button through the KHBtn interface.
        For Each oBtn As KHButtons.KHBtn In New KHButtons.KHBtn() {oBordered, oBorderless}
            ' Both buttons share one title, so whichever event fires last wins. The type name
            ' shows which kind of button raised it.
            AddHandler oBtn.BtnDisabled, Sub(oSender) oWindow.Title = oSender.GetType().Name & " raised BtnDisabled"
            AddHandler oBtn.BtnVisiblityChanged, Sub(oSender, oVis) oWindow.Title = oSender.GetType().Name & " is " & oVis.ToString()
        Next

        ' Run shows the window and blocks until it closes.
        Dim oApp As New Application()
        oApp.Run(oWindow)
    End Sub

End Module
