''' <summary>
''' Form1's start, Add controller, GetImage and Save..., clicked as a user would, with the stand-in
''' camera of stubs/.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly m_form As New Form1
    ''' <summary>
    ''' Each test instance gets its own randomly named folder under the temp path, and Dispose
    ''' deletes it with everything in it, so pictures from different tests never collide.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(m_dir)
        ' The box is filled before Show so that the start test can check that showing the form
        ' empties it again.
        m_form.Controls("optionGroupBox").Controls("txtOption").Text = "left over"
        m_form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
        Directory.Delete(m_dir, True)
    End Sub

    ''' <summary>Points the stand-in camera at a picture of this format and size.</summary>
    Private Sub PointCamera(ByVal format As ImageFormat, ByVal width As Integer, ByVal height As Integer)
        Dim picturePath As String = Path.Combine(m_dir, "camera." & format.ToString())
        Using picture As New Bitmap(width, height)
            picture.Save(picturePath, format)
        End Using
        Environment.SetEnvironmentVariable("CAMERA_STUB_IMAGE", picturePath)
    End Sub

    Private Sub Click(ByVal name As String)
        CType(m_form.Controls(name), Button).PerformClick()
    End Sub

    Private ReadOnly Property Shown As Image
        Get
            Return CType(m_form.Controls("PictureBox1"), PictureBox).Image
        End Get
    End Property

    Private Function FormField(ByVal name As String) As Object
        ' This reads a private instance field of Form1 by its name; a misspelt name makes GetField
        ' return Nothing and the call fails.
        Return GetType(Form1).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m_form)
    End Function

    ''' <summary>
    ''' Clicks Save... and answers its dialog with this file name, or cancels it when the name is
    ''' Nothing. Returns the file type the dialog offered, or Nothing when no dialog came.
    ''' </summary>
    Private Function ClickSave(ByVal fileName As String) As String
        Dim offered As String = Nothing
        ' The timer is started before the click so that its ticks can answer a dialog that the
        ' click opens and waits on.
        Using answer As New Timer With {.Interval = 100}
            AddHandler answer.Tick,
                Sub()
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                    ' No dialog yet, so the timer waits for the next tick; if none ever comes, the
                    ' timer ticks until the Using block disposes it.
                    If dialog Is Nothing Then Return
                    answer.Stop()
                    ' Only boxes whose type is exactly ComboBox count, not derived ones; the
                    ' DropDownList one shows the file type and the DropDown one takes the name.
                    Dim boxes = dialog.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()
                    offered = boxes.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).Text
                    boxes.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                    dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = If(fileName Is Nothing, "Cancel", "Save")).PerformClick()
                End Sub
            answer.Start()
            Click("btnSave")
        End Using
        ' offered stays Nothing when no dialog came, which the last test relies on.
        Return offered
    End Function

    <Fact>
    Public Sub StartOpensTheWindowOnWorkspaceZeroWithAnEmptyOption()
        Assert.True(m_form.Visible)
        Assert.Same(CType(FormField("caoEng"), CaoEngine).Workspaces.Item(0), FormField("caoWS"))
        Assert.Equal(String.Empty, m_form.Controls("optionGroupBox").Controls("txtOption").Text)
    End Sub

    <Fact>
    Public Sub AddControllerAgainRemovesTheFirstAndAddsAnew()
        PointCamera(ImageFormat.Jpeg, 32, 24)
        Click("bntAddController")
        Dim firstController As CaoController = FormField("ctrlCamera")
        Dim firstPicture As CaoFile = FormField("m_filePicture")
        ' Index is the item's place in its owner's list, so the first controller and its file are
        ' both at 0.
        Assert.Equal(0, firstController.Index)
        Assert.Equal(0, firstPicture.Index)

        Click("bntAddController")

        Dim secondController As CaoController = FormField("ctrlCamera")
        Dim secondPicture As CaoFile = FormField("m_filePicture")
        ' IndexOf gives -1 once an item is gone, so these show that the first controller and its
        ' file were removed from their collections.
        Assert.Equal(-1, firstController.Index)
        Assert.Equal(-1, firstPicture.Index)
        Assert.NotSame(firstController, secondController)
        Assert.Equal(0, secondController.Index)
        Assert.Equal(0, secondPicture.Index)
    End Sub

    <Fact>
    Public Sub GetImageShowsTheCamerasPicture()
        PointCamera(ImageFormat.Jpeg, 32, 24)
        Click("bntAddController")
        Click("Button1")

        Assert.Equal(New Size(32, 24), Shown.Size)
        ' Same size and format as the camera's JPEG means the frame's bytes were shown as they
        ' are.
        Assert.True(Shown.RawFormat.Equals(ImageFormat.Jpeg))
    End Sub

    <Theory>
    <InlineData("Jpeg", "JPEG(*.jpeg;*.jpg)")>
    <InlineData("Bmp", "BMP(*.bmp)")>
    Public Sub SaveWritesTheShownPictureToTheChosenFile(ByVal formatName As String, ByVal fileType As String)
        ' The InlineData name selects the shared ImageFormat property of that name, Jpeg or Bmp.
        Dim format As ImageFormat = GetType(ImageFormat).GetProperty(formatName).GetValue(Nothing)
        PointCamera(format, 40, 30)
        Click("bntAddController")
        Click("Button1")
        Dim savedPath As String = Path.Combine(m_dir, "saved." & formatName)

        ' The offered file type follows the shown picture's format: a JPEG frame offers the JPEG
        ' entry, a BMP frame the BMP entry.
        Assert.Equal(fileType, ClickSave(savedPath))

        ' Disposing the image releases the file so that Dispose can delete the folder.
        Using saved As Image = Image.FromFile(savedPath)
            Assert.Equal(New Size(40, 30), saved.Size)
            Assert.True(saved.RawFormat.Equals(format))
        End Using
    End Sub

    <Fact>
    Public Sub GetImageAndSaveDoNothingWithoutAControllerOrAPicture()
        Click("Button1")
        Assert.Null(Shown)
        Assert.Null(ClickSave(Nothing))

        PointCamera(ImageFormat.Jpeg, 32, 24)
        Click("bntAddController")
        ' A controller without a GetImage click still brings no dialog.
        Assert.Null(ClickSave(Nothing))
    End Sub
End Class
