Imports System
Imports System.IO
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.Storage
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Navigation
Imports Windows.Media
Imports Windows


''' <summary>
''' Only one of the Play and Stop buttons is enabled at a time, and the XAML starts with Stop
''' disabled.
''' </summary>
Public NotInheritable Class BelrenorShowPage
    Inherits Page

    ' Spielt die Sounddatei nach dem Verlassen nicht weiter
    Protected Overrides Sub OnNavigatedFrom(e As NavigationEventArgs)

        'mediaelement zuzugriff haben
        MediaElement1.Stop()

        MyBase.OnNavigatedFrom(e)

    End Sub

    ' Spielt die Sounddatei nach dem Verlassen nicht weiter
    Private Sub BelrenorShowPage_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        MediaElement1.Stop()
    End Sub

    ' behandelt den Play-Button
    Private Sub playButton_Click(sender As Object, e As RoutedEventArgs) Handles playButton.Click

        MediaElement1.Play()

        playButton.IsEnabled = False
        stopButton.IsEnabled = True

    End Sub

    ' behandelt den Stop-Button
    Private Sub stopButton_Click(sender As Object, e As RoutedEventArgs) Handles stopButton.Click

        MediaElement1.Stop()

        stopButton.IsEnabled = False
        playButton.IsEnabled = True

    End Sub
    ''' <summary>
    ''' Being Async Sub, this is not awaited by navigation, so the page appears before the
    ''' picture is set. A missing belrenorInfo.xml or malformed XML raises an exception here
    ''' that no caller catches.
    ''' </summary>
    Protected Overrides Async Sub OnNavigatedTo(e As NavigationEventArgs)

        Dim BelrenorXml As XElement

        ' Ordner Pictures/belrenorXML oeffnen
        Dim picturesFolder As StorageFolder = KnownFolders.PicturesLibrary
        ' OpenIfExists creates the folder on first run, so only the file lookup below can
        ' fail.
        Dim belrenorFolder As StorageFolder = Await picturesFolder.
                  CreateFolderAsync("belrenorXML",
                                     CreationCollisionOption.OpenIfExists)

        'XML oeffnen und einlesen
        Dim belrenorDatei As StorageFile
        belrenorDatei = Await _
                    belrenorFolder.GetFileAsync("belrenorInfo.xml")
        Using belrenorDateiLesen As IRandomAccessStream =
             Await belrenorDatei.OpenAsync(FileAccessMode.Read)

            Using reader As New StreamReader(
                    belrenorDateiLesen.AsStream(),
                    System.Text.Encoding.UTF8)
                Dim belrenorFileContent As String = reader.ReadToEnd()

                'ausgewaehlter Text aus XML
                BelrenorXml = XElement.Parse(belrenorFileContent)
            End Using
        End Using


        'Belrenor Zeigen
        BelrenorImage.Source =
            New BitmapImage(
                New Uri("ms-appx:///Images/" & BelrenorXml...<Image>.Value))


        MediaElement1.Source = New Uri("ms-appx:///WAV/" & BelrenorXml...<Wav>.Value)

    End Sub


End Class
