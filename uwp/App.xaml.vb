''' <summary>
''' The start of the UWP version: on launch the window shows MainPage in a Frame.
''' </summary>
NotInheritable Class App
    Inherits Application

    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
        Dim rootFrame As New Frame
        Window.Current.Content = rootFrame
        rootFrame.Navigate(GetType(MainPage), e.Arguments)
        Window.Current.Activate()
    End Sub
End Class
