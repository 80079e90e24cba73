Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Navigation


''' <summary>
''' Provides application-specific behavior to supplement the default Application class.
''' </summary>
Partial NotInheritable Class App
    Inherits Application


    ''' <summary>
    ''' Initializes the singleton application object.  This is the first line of authored code
    ''' executed, and as such is the logical equivalent of main() or WinMain().
    ''' </summary>
    Public Sub New()


        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Invoked when the application is launched normally by the end user.  Other entry points
    ''' will be used when the application is launched to open a specific file, to display
    ''' search results, and so forth.
    ''' </summary>
    ''' <param name="args">Details about the launch request and process.</param>
    Protected Overrides Sub OnLaunched(args As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)

        ' On first launch the window has no content, so the cast yields Nothing and the block
        ' below builds the frame; content that is not a Frame would make DirectCast throw.
        Dim rootFrame As Frame = DirectCast(Window.Current.Content, Frame)

        ' Do not repeat app initialization when the Window already has content,
        ' just ensure that the window is active.
        If rootFrame Is Nothing Then
            ' Create a Frame to act as the navigation context and navigate to the first page.
            rootFrame = New Frame()


            If args.PreviousExecutionState = ApplicationExecutionState.Terminated Then
            End If


            ' Place the frame in the current Window.
            Window.Current.Content = rootFrame
        End If

        ' Content is empty only when no page has been shown yet, so a reactivated window keeps
        ' its current page instead of returning to MainPage.
        If rootFrame.Content Is Nothing Then


            ' When the navigation stack isn't restored navigate to the first page,
            ' configuring the new page by passing required information as a navigation
            ' parameter.
            If Not rootFrame.Navigate(GetType(MainPage), args.Arguments) Then
                ' Navigate returns False when the page cannot be created, and this ends the
                ' launch rather than leaving an empty window.
                Throw New Exception("Failed to create initial page")
            End If

        End If


        ' Ensure the current window is active.
        Window.Current.Activate()

    End Sub

    ''' <summary>
    ''' Invoked when application execution is being suspended. Application state is saved
    ''' without knowing whether the application will be terminated or resumed with the contents
    ''' of memory still intact.
    ''' </summary>
    ''' <param name="sender">The source of the suspend request.</param>
    ''' <param name="e">Details about the suspend request.</param>
    Private Sub OnSuspending(sender As Object, e As SuspendingEventArgs) Handles Me.Suspending
        ' The deferral is completed at once, so nothing is saved and suspension proceeds
        ' immediately; any state saving belongs between these two lines, before Complete.
        Dim deferral As SuspendingDeferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub

End Class
