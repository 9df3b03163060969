' Shows and saves pictures from a camera reached through the ORiN2 CAO engine's DirectShow
' provider. Loading the form creates the engine and takes its first workspace. The add-controller
' button builds a controller and its "Picture" file item, the capture button reads that item's
' bytes into the picture box, and the save button writes the shown image. Capture and save return
' at once until a controller has been added.
Imports ORiN2.interop.CAO
Imports System.IO

Public Class Form1
    Dim caoEng As CaoEngine = Nothing
    Dim caoWS As CaoWorkspace = Nothing

    ''' <summary>
    ''' Set together by the add-controller handler; the other handlers treat Nothing here as meaning
    ''' no camera is connected.
    ''' </summary>
    Dim ctrlCamera As CaoController = Nothing
    Dim m_filePicture As CaoFile = Nothing

    <System.STAThreadAttribute()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(Form1)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        caoEng = New CaoEngine
        caoWS = caoEng.Workspaces.Item(0)

        ' オプション再設定
        txtOption.Text = String.Empty
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ctrlCamera Is Nothing Then
            Return
        End If

        ' Each read of Value asks the provider for an image as bytes; FromStream throws if they
        ' are not a decodable image.
        Dim image_bytes As Byte() = m_filePicture.Value
        Dim ms As MemoryStream = New MemoryStream(image_bytes)
        Dim oldImage As System.Drawing.Image = PictureBox1.Image
        PictureBox1.Image = System.Drawing.Image.FromStream(ms)
        ' Disposing only after the swap means the box never holds a disposed image.
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If ctrlCamera Is Nothing Then
            Return
        End If

        ' 取得画像がなければ、処理を抜ける
        If PictureBox1.Image Is Nothing Then
            Return
        End If


        Dim f As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()

        ' 保存する画像フォーマットの取得
        Dim picFmt As System.Drawing.Imaging.ImageFormat
        ' RawFormat reflects the decoded bytes; for formats other than BMP or JPEG no filter is
        ' set.
        picFmt = PictureBox1.Image.RawFormat

        ' 拡張子のフィルター選択
        If picFmt.Equals(System.Drawing.Imaging.ImageFormat.Bmp) Then
            f.Filter = "BMP(*.bmp)|*.bmp;|すべてのファイル(*.*)|*.*"
        ElseIf picFmt.Equals(System.Drawing.Imaging.ImageFormat.Jpeg) Then
            f.Filter = "JPEG(*.jpeg;*.jpg)|*.jpeg;*.jpg|すべてのファイル(*.*)|*.*"
        End If

        ' ファイル名
        f.FileName = "新しい画像ファイル"
        ' ダイアログのタイトル
        f.Title = "画像の保存先を選択してください"

        Dim bi As System.Windows.Forms.DialogResult = f.ShowDialog()
        If bi = DialogResult.OK Then
            ' 名前を付けて保存
            PictureBox1.Image.Save(f.FileName)
        End If

    End Sub

    Private Sub bntAddController_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntAddController.Click
        'もし既にコントローラを追加していて、さらにcamera用のコントローラが有ればそれを削除して開放する(解放)
        If ctrlCamera IsNot Nothing Then
            '対象となる任意コントローラの削除
            If m_filePicture IsNot Nothing Then
                ' The item and the controller leave their collections before their COM references
                ' are released, and the file goes before the controller.
                ctrlCamera.Files.Remove(m_filePicture.Index)
            End If
            caoWS.Controllers.Remove(ctrlCamera.Index)

            '確保したオブジェクトの解放
            If m_filePicture IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_filePicture)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ctrlCamera)

            '2回目以降の追加に備え未定義にしておく
            ctrlCamera = Nothing
            m_filePicture = Nothing
        End If

        '任意コントローラの追加
        ctrlCamera = caoWS.AddController("Cam1", "CaoProv.DirectShow", "", txtOption.Text)

        'ファイルの追加
        m_filePicture = ctrlCamera.AddFile("Picture", Nothing)
    End Sub

End Class
