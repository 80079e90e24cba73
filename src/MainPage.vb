Imports Windows.Foundation
Imports Windows.Graphics.Imaging
Imports Windows.UI.Input.Inking
Imports Windows.Storage
Imports Windows.Storage.FileProperties
Imports Windows.Storage.Streams
Imports Windows.UI
Imports Windows.UI.Core
Imports Windows.UI.Popups
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Navigation

' Belrenor: the BelrenorInfo structure contains a reference to a particular
' Belrenor png or to a wav recording.
''' <summary>
''' The minimal set of info needed to rehydrate throwaway data structures such as the ListBox.
''' </summary>
Friend Structure BelrenorInfo
    ''' <summary>
    ''' Each instance fills just one of the two properties, depending on which list it feeds.
    ''' </summary>
    Public Property BelrenorImage As String
    Public Property myWav As String
End Structure

''' <summary>
''' The Belrenor main page.
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page


#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="MainPage"/> class.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region


#Region "Private member variables"

    ' The previously-loaded XML document containing belrenor images 
    Private xmldoc As XElement
    ''' <summary>
    ''' Kept after loading so Save can map the selected index back to its Item element.
    ''' </summary>
    Private wavXmldoc As XElement
    ' The name of the image selected from the ListBox
    Private belrenorSelectedImage As String
    ' ditto for the WAV file batch
    Private wavSelectedFile As String

#End Region

#Region "OnSelectionChanged"
    '
    ' Invoked in response to changes on the belrenorListBox selection.
    '
    Private Sub belrenorListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles belrenorListBox.SelectionChanged
        ' Save needs both a picture and a recording. Either list losing its selection disables
        ' it again.
        If Me.belrenorListBox.SelectedIndex >= 0 AndAlso Me.wavListBox.SelectedIndex >= 0 Then
            Me.saveButton.IsEnabled = True
        Else
            Me.saveButton.IsEnabled = False
        End If
    End Sub

    Private Sub wavListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles wavListBox.SelectionChanged
        ' Kept identical to the picture list's handler so the Save state does not depend on
        ' which list changed last.
        If Me.belrenorListBox.SelectedIndex >= 0 AndAlso Me.wavListBox.SelectedIndex >= 0 Then
            Me.saveButton.IsEnabled = True
        Else
            Me.saveButton.IsEnabled = False
        End If
    End Sub
#End Region

#Region "OnActivated"
    Private Sub backButton_Click(sender As Object, e As RoutedEventArgs) Handles backButton.Click
        '
        ' Back to showing only the start bar.
        '
        Me.myFrame.Visibility = Windows.UI.Xaml.Visibility.Collapsed

    End Sub

    '
    ' Navigate to BelrenorShowPage, where the saved Belrenor will be displayed.
    '
    Private Sub openButton_Click(sender As Object, e As RoutedEventArgs) Handles openButton.Click
        '
        ' Reset the Frame visibility, which was changed on backButton_Click()
        ' Show the new Belrenor
        '
        Me.myFrame.Visibility = Windows.UI.Xaml.Visibility.Visible
        Me.backButton.IsEnabled = True
        Me.myFrame.Navigate(GetType(BelrenorShowPage), Nothing)

    End Sub
#End Region


#Region "Nav OnActivated"

    '
    ' Invoked when the page is navigated to.
    ' Enables the openButton and fills the ListBoxes from the XML docs.
    '
    Protected Overrides Async Sub OnNavigatedTo(e As NavigationEventArgs)
        '
        ' Create a new folder or reuse an existing folder for Belrenor objects
        '
        Dim myPictures As StorageFolder = KnownFolders.PicturesLibrary
        ' OpenIfExists lets every visit to the page reuse the same folder instead of failing
        ' once it exists.
        Dim result As StorageFolder = Await myPictures.CreateFolderAsync("belrenorXML", CreationCollisionOption.OpenIfExists)

        '
        ' Set the openButton IsEnabled property:
        '   True: if Belrenor objects are present
        '   False: if not
        '
        Dim items As IReadOnlyList(Of StorageFile) = Await result.GetFilesAsync()

        ' Any file in belrenorXML enables Open, not only belrenorInfo.xml.
        If items.Count > 0 Then
            Me.openButton.IsEnabled = True
        Else
            Me.openButton.IsEnabled = False
        End If


        '
        ' Read in the XML docs
        '
        xmldoc = XElement.Load("belrenor.xml")

        Dim belrenorCompilation As New List(Of BelrenorInfo)

        For Each belrenorItem As XElement In xmldoc.Descendants("Item")
            ' The ms-appx prefix makes the bound Image load the file from the app package's
            ' Images folder.
            belrenorCompilation.Add(New BelrenorInfo() With {.BelrenorImage = "ms-appx:///Images/" + belrenorItem.Attribute("small").Value})
        Next

        '
        ' Rehydrate the ListBox, source it from the new List
        '
        Me.belrenorListBox.ItemsSource = belrenorCompilation

        wavXmldoc = XElement.Load("sound.xml")

        Dim wavCompilation As New List(Of BelrenorInfo)

        For Each wav As XElement In wavXmldoc.Descendants("Item")
            ' Only myWav is set here, so BelrenorImage stays Nothing for sound items. The same
            ' structure serves both lists.
            wavCompilation.Add(New BelrenorInfo() With {.myWav = wav.Attribute("word").Value})
        Next

        Me.wavListBox.ItemsSource = wavCompilation
    End Sub

#End Region


#Region "Save a Belrenor object"

    '
    ' Build a Belrenor object from the selected belrenor image and wav filename
    ' as a <Belrenor> root element containing <Image> and <Wav>
    ' Save the Belrenor object in belrenorXML
    ' Navigate to BelrenorShowPage to display it
    '
    Private Async Sub saveButton_Click(sender As Object, e As RoutedEventArgs) Handles saveButton.Click
        '
        ' Show the frame
        '
        Me.myFrame.Visibility = Windows.UI.Xaml.Visibility.Visible

        '
        ' Get the selected belrenorXML filename and wav filename
        '
        Me.belrenorSelectedImage = xmldoc.Descendants("Item").ElementAtOrDefault(Me.belrenorListBox.SelectedIndex).Attribute("Large").Value
        ' The saved values come from the "Large" and "wav" attributes, not the "small" and
        ' "word" attributes the lists display. SelectedIndex maps back to the right Item only
        ' because both lists were filled in document order from Descendants("Item").
        Me.wavSelectedFile = wavXmldoc.Descendants("Item").ElementAtOrDefault(Me.wavListBox.SelectedIndex).Attribute("wav").Value


        ' Create a new belrenor XML doc
        Dim document As New XElement("Belrenor")

        Dim imageElement As New XElement("Image")

        '
        ' add the Image element and filename to XDoc
        '
        imageElement.Add(belrenorSelectedImage)
        document.Add(imageElement)

        '
        ' add the Wav element and sound filename to XDoc
        '
        Dim sound As New XElement("Wav")
        ' Adding a string places it as the element's text content.
        sound.Add(wavSelectedFile)
        document.Add(sound)

        '
        ' Save the belrenor doc to a file in the Pictures library
        ' This persists the Belrenor object
        '
        ' Transform the XDoc to a string
        ' XElement.ToString writes no XML declaration, so the file holds only the Belrenor
        ' element.
        Dim xdocToString As String = document.ToString()


        Dim myPictures As StorageFolder = KnownFolders.PicturesLibrary
        ' The folder is opened again here so saving does not depend on OnNavigatedTo having
        ' finished.
        Dim result As StorageFolder = Await myPictures.CreateFolderAsync("belrenorXML", CreationCollisionOption.OpenIfExists)


        ' and this persists the belrenor XML object
        Dim file As StorageFile = Await result.CreateFileAsync("belrenorInfo.xml", CreationCollisionOption.ReplaceExisting)

        Using stream As IRandomAccessStream = Await file.OpenAsync(FileAccessMode.ReadWrite)
            Dim writer = New DataWriter(stream)
            ' Not used.
            writer.UnicodeEncoding = Streams.UnicodeEncoding.Utf8
            writer.WriteString(xdocToString)
            ' Without StoreAsync the buffered string never reaches the file before the stream
            ' is disposed.
            Await writer.StoreAsync()
        End Using

        '
        ' Navigate to BelrenorShowPage to display the Belrenor
        '
        Me.backButton.IsEnabled = True
        ' The file now exists, so Open can show it again after Back.
        Me.openButton.IsEnabled = True
        ' Nothing is passed along, so BelrenorShowPage receives no reference to the pairing
        ' just saved.
        Me.myFrame.Navigate(GetType(BelrenorShowPage), Nothing)
    End Sub

#End Region


End Class
