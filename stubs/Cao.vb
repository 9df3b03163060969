' Stand-in for the ORiN2 CAO engine (ORiN2.interop.CAO), a COM server that commands devices,
' and its DirectShow camera provider: only the members that Form1 calls. The camera's frames
' are the bytes of the picture file that the environment variable CAMERA_STUB_IMAGE names.

''' <summary>
''' A COM class to Mono, so that Marshal.ReleaseComObject takes the classes built on it.
''' </summary>
<ComImport(), Guid("756f025e-e949-4378-96d6-6b949260ccfd")>
Public Class CaoComObject
End Class

''' <summary>
''' Objects that an Index finds: an object's Index is its place here.
''' </summary>
Public Class CaoCollection(Of T)
    Friend ReadOnly Items As New List(Of T)

    Public Sub Remove(ByVal index As Integer)
        Items.RemoveAt(index)
    End Sub
End Class

Public Class CaoEngine
    Public ReadOnly Property Workspaces As New List(Of CaoWorkspace) From {New CaoWorkspace}
End Class

Public Class CaoWorkspace
    Public ReadOnly Property Controllers As New CaoCollection(Of CaoController)

    Public Function AddController(ByVal name As String, ByVal provider As String, ByVal machine As String, ByVal [option] As String) As CaoController
        If provider <> "CaoProv.DirectShow" Then
            Throw New COMException("Provider not found: " & provider)
        End If
        ' Opening the camera: the stand-in camera is the picture file that CAMERA_STUB_IMAGE names.
        Dim imagePath As String = Environment.GetEnvironmentVariable("CAMERA_STUB_IMAGE")
        If String.IsNullOrEmpty(imagePath) OrElse Not File.Exists(imagePath) Then
            Throw New COMException("The camera can't be opened: CAMERA_STUB_IMAGE names no picture file.")
        End If
        Dim controller As New CaoController(Controllers, imagePath)
        Controllers.Items.Add(controller)
        Return controller
    End Function
End Class

''' <summary>
''' An object that a collection holds: its Index is its place there. A COM object to Mono.
''' </summary>
Public Class CaoItem
    Inherits CaoComObject

    Private ReadOnly m_owner As IList

    ' Each class built on this one registers this callback in its own Shared Sub New: Mono looks it
    ' up by the class that is created.
    Protected Shared Function NewUnknown(ByVal aggregator As IntPtr) As IntPtr
        Return Marshal.GetIUnknownForObject(New Object)
    End Function

    Friend Sub New(ByVal owner As IList)
        m_owner = owner
    End Sub

    Public ReadOnly Property Index As Integer
        Get
            Return m_owner.IndexOf(Me)
        End Get
    End Property
End Class

Public Class CaoController
    Inherits CaoItem

    Private ReadOnly m_imagePath As String
    Public ReadOnly Property Files As New CaoCollection(Of CaoFile)

    Shared Sub New()
        ExtensibleClassFactory.RegisterObjectCreationCallback(AddressOf NewUnknown)
    End Sub

    Friend Sub New(ByVal owner As CaoCollection(Of CaoController), ByVal imagePath As String)
        MyBase.New(owner.Items)
        m_imagePath = imagePath
    End Sub

    Public Function AddFile(ByVal name As String, ByVal [option] As String) As CaoFile
        Dim picture As New CaoFile(Files, m_imagePath)
        Files.Items.Add(picture)
        Return picture
    End Function
End Class

Public Class CaoFile
    Inherits CaoItem

    Private ReadOnly m_imagePath As String

    Shared Sub New()
        ExtensibleClassFactory.RegisterObjectCreationCallback(AddressOf NewUnknown)
    End Sub

    Friend Sub New(ByVal owner As CaoCollection(Of CaoFile), ByVal imagePath As String)
        MyBase.New(owner.Items)
        m_imagePath = imagePath
    End Sub

    ''' <summary>
    ''' Each read grabs a frame: the bytes of the camera's picture file, as they are.
    ''' </summary>
    Public ReadOnly Property Value As Object
        Get
            Return File.ReadAllBytes(m_imagePath)
        End Get
    End Property
End Class
