' Runs a camera page: it lists the video capture devices, shows a live preview and saves each
' shutter press as a PNG in a CameraSample folder under the Pictures library. OnNavigatedTo and
' DataShow both enumerate devices into myCamera and start a default-device preview. CameraRestart
' rebuilds the capture from myCamera(0) whenever the window becomes visible again. The shutter
' handler uses the preview's MediaCapture to write a file, then loads it back into Image1.
Imports Windows.Devices.Enumeration
Imports Windows.Media.Capture
Imports Windows.Media.MediaProperties
Imports Windows.Storage
Imports Windows.Storage.Streams
Imports Windows.UI.Core
Imports Windows.UI.Popups
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging

Public NotInheritable Class MainPage
    Inherits Page

    ''' <summary>
    ''' Filled only by the shutter handler, after each capture, with the folder's full file list.
    ''' </summary>
    Dim myPictureFiles As IReadOnlyList(Of IStorageFile)
    Dim myMediaCapture As MediaCapture
    Dim Index As Integer
    Dim saveBmp As BitmapImage
    ''' <summary>
    ''' Set by each device enumeration and later read by CameraRestart, which uses only its first
    ''' entry.
    ''' </summary>
    Dim myCamera As DeviceInformationCollection
    Dim saveImageFileName As String
    ''' <summary>
    ''' The file written by the most recent shutter press, which is read back for display.
    ''' </summary>
    Dim myFile As StorageFile
    Protected Overrides Async Sub OnNavigatedTo(e As Windows.UI.Xaml.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)


        'フォルダーを作成。既存なら開くだけ
        Dim cameraFolder As StorageFolder = KnownFolders.PicturesLibrary
        Dim SubFolder As StorageFolder = Await cameraFolder.CreateFolderAsync("CameraSample",
                                                                              CreationCollisionOption.OpenIfExists)

        '[cameraSample]フォルダー内のファイルリストを取得
        Dim PictureFiles = Await SubFolder.GetFilesAsync()

        'ビューの状態が変化するとイベントハンドラが呼ばれる(表示非表示状態)
        AddHandler Windows.UI.Xaml.Window.Current.VisibilityChanged, AddressOf Current_Changed
        ' Any failure in enumeration, initialization or preview start lands in the single catch,
        ' so the user sees the same no-camera message for every cause.
        Try
            'カメラの選択用
            cameraComboBox.Items.Clear()
            'カメラの一覧を取得
            myCamera = Await DeviceInformation.FindAllAsync(DeviceClass.VideoCapture)

            'カメラの情報をコンボボックスに追加する
            For count = 0 To myCamera.Count - 1
                Dim DInfo As DeviceInformation = myCamera(count)
                cameraComboBox.Items.Add(DInfo.Name)
            Next
            cameraComboBox.SelectedIndex = 0
            '変数のインスタンスを生成。カメラがあればoK。
            myMediaCapture = New MediaCapture()
            ' With no settings, InitializeAsync opens the system default camera, which need not be
            ' the one shown at index 0 of the combo box.
            Await myMediaCapture.InitializeAsync()
            CaptureElement1.Source = myMediaCapture
            Await myMediaCapture.StartPreviewAsync()
        Catch
            ErrorShow()
        End Try
    End Sub
    ''' <summary>
    ''' カメラの再立ち上げ
    ''' </summary>
    Private Async Sub Current_Changed(sender As Object, e As VisibilityChangedEventArgs)
        ' Only the change to visible is acted on, so hiding the window leaves the current capture
        ' as it is.
        If e.Visible = True Then
            Await CameraRestart()
        End If
    End Sub
    ''' <summary>
    ''' Uses the device list from the last enumeration and always opens myCamera(0), whatever
    ''' the combo box shows. The previous capture is released first. A failure shows the
    ''' no-camera message and disables the shutter button; a later restart that works enables it.
    ''' </summary>
    Private Async Function CameraRestart() As Task
        ' Nothing here only if the first setup failed before the capture object was created.
        If myMediaCapture IsNot Nothing Then
            CaptureElement1.Source = Nothing
            myMediaCapture.Dispose()
        End If
        myMediaCapture = New MediaCapture
        Try
            ' An empty or unset myCamera makes the index below throw, which the catch turns into
            ' the no-camera message.
            Dim mySetting As New MediaCaptureInitializationSettings
            'カメラを開く？
            mySetting.VideoDeviceId = myCamera(0).Id
            'カメラの初期化
            Await myMediaCapture.InitializeAsync(mySetting)
            'カメラをレンダリング
            CaptureElement1.Source = myMediaCapture
            'キャプチャを開始
            Await myMediaCapture.StartPreviewAsync()
            shutterButton.IsEnabled = True
        Catch
            ErrorShow()
        End Try
    End Function
    ''' <summary>
    ''' Repeats OnNavigatedTo's enumeration and default-device start without adding the visibility
    ''' handler.
    ''' </summary>
    Private Async Function DataShow() As Task
        'フォルダーを作成。既存なら開くだけ
        Dim cameraFolder As StorageFolder = KnownFolders.PicturesLibrary
        Dim SubFolder As StorageFolder = Await cameraFolder.CreateFolderAsync("CameraSample",
                                                                              CreationCollisionOption.OpenIfExists)
        '[cameraSample]フォルダー内のファイルリストを取得
        Dim PictureFiles = Await SubFolder.GetFilesAsync()
        Try
            'カメラの選択用
            cameraComboBox.Items.Clear()
            'カメラの一覧を取得
            myCamera = Await DeviceInformation.FindAllAsync(DeviceClass.VideoCapture)

            'カメラの情報をコンボボックスに追加する
            For count = 0 To myCamera.Count - 1
                Dim DInfo As DeviceInformation = myCamera(count)
                cameraComboBox.Items.Add(DInfo.Name)
            Next
            cameraComboBox.SelectedIndex = 0
            '変数のインスタンスを生成。カメラがあればoK。
            myMediaCapture = New MediaCapture()
            Await myMediaCapture.InitializeAsync()
            CaptureElement1.Source = myMediaCapture
            Await myMediaCapture.StartPreviewAsync()
        Catch
            ErrorShow()
        End Try
    End Function
    ''' <summary>
    ''' As an Async Sub it cannot be awaited, so callers go on at once and the button is disabled
    ''' only after the user closes the dialog.
    ''' </summary>
    Private Async Sub ErrorShow()
        Dim message As New MessageDialog("カメラが装備されておりません。")
        Await message.ShowAsync()
        shutterButton.IsEnabled = False

    End Sub
    Private Async Sub shutterButton_Click(sender As Object, e As RoutedEventArgs) Handles shutterButton.Click

        'フォルダーを作成。既存なら開くだけ
        Dim cameraFolder As StorageFolder = KnownFolders.PicturesLibrary
        ' The name has one-second precision, so a second press within the same second gets a
        ' unique name from CreateFileAsync.
        Dim SubFolder As StorageFolder = Await cameraFolder.CreateFolderAsync("CameraSample",
                                                                              CreationCollisionOption.OpenIfExists)
        'ファイル作成は撮影ボタンごとに作成する
        myFile = Await SubFolder.CreateFileAsync(DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & ".png",
                                                CreationCollisionOption.GenerateUniqueName)
        ' CreateFileAsync may change the name, so myFile.Name, not this string, is the name
        ' actually on disk.
        saveImageFileName = DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & ".png"

        'キャプチャーの品質を指定する
        Dim imgProperties As New ImageEncodingProperties
        ' Asks for a 640 by 480 PNG, whatever resolution the preview is using.
        imgProperties.Subtype = "png"
        imgProperties.Width = 640
        imgProperties.Height = 480

        '画像キャプチャをファイルの保存
        Await myMediaCapture.CapturePhotoToStorageFileAsync(imgProperties, myFile)

        '[cameraSample]フォルダー内のファイルリストを取得
        myPictureFiles = Await SubFolder.GetFilesAsync()

        '保存されているピクチャーファイルを変数myPictureFilesに格納する
        Index = myPictureFiles.Count
        ' Index now counts the new photo as well: a folder with 3 older files gives 4.
        saveBmp = New BitmapImage

        'ファイルからストリームを開く
        ' SetSource reads the whole picture before it returns, so the stream is closed after it.
        Using stream As IRandomAccessStream = Await myFile.OpenReadAsync()
            saveBmp.SetSource(stream)
        End Using
        'XAMLでリソース描画して表示
        Image1.Source = saveBmp

        ' Shown only after the file has been written and displayed, so the user is told once the
        ' save is complete.
        Dim message As New MessageDialog("ピクチャーフォルダ内のCameraSampleフォルダ―に保存しました。")
        Await message.ShowAsync()

    End Sub
End Class
