Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports AxWMPLib
Imports EVRITRO.VistaP2P.Common
Imports EVRITRO.VistaP2P.Win.Chat
Imports EVRITRO.VistaP2P.Win.File
Imports EVRITRO.VistaP2P.Win.Media
Imports EVRITRO.VistaP2P.Win.Picture
Imports Xunit

''' <summary>
''' Two of each program's Form1, signed into one network through the stand-in mesh that the
''' test's App.config names, driven through the forms' own controls.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Starts one PeerMesh.Mesh on port 18053 on a background thread before any test builds a form,
    ''' so every sign-in has a mesh to reach; as a background thread it does not keep the test
    ''' process alive after the tests end.
    ''' </summary>
    Shared Sub New()
        Dim mesh As New Thread(AddressOf New PeerMesh.Mesh(18053).Run)
        mesh.IsBackground = True
        mesh.Start()
    End Sub

    ''' <summary>
    ''' Searches the whole control tree, nested containers included, and casts the first match, so a
    ''' missing name throws IndexOutOfRangeException and a wrong type throws InvalidCastException.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Polls up to 500 times with 10 ms sleeps, about five seconds plus message pumping, and calls
    ''' DoEvents each round so the forms' handlers can run on this thread; the final Assert
    ''' re-checks so a timeout fails the test.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        For i As Integer = 1 To 500
            If condition() Then Exit For
            Application.DoEvents()
            Thread.Sleep(10)
        Next
        Assert.True(condition())
    End Sub

    ''' <summary>
    ''' Shows the form and signs in through its network manager's boxes and button.
    ''' </summary>
    Private Shared Function SignIn(form As Form, user As String, network As String) As Form
        form.Show()
        Find(Of TextBox)(form, "UserName").Text = user
        Find(Of TextBox)(form, "NetworkName").Text = network
        Find(Of TextBox)(form, "Password").Text = "secret"
        Find(Of Button)(form, "SignInButton").PerformClick()
        Return form
    End Function

    Private Shared Sub Chat(ann As Form, bob As Form, chatControl As String)
        Dim annChat As ChatControl = Find(Of ChatControl)(ann, chatControl)
        ' Sends only after ann's send button is enabled and her status reports bob joining, so bob
        ' is in the network before the message goes out.
        WaitFor(Function() annChat.SendMessage.Enabled AndAlso Find(Of Label)(ann, "Status").Text.StartsWith("bob joined"))
        annChat.NewMessage.Text = "hello"
        annChat.SendMessage.PerformClick()
        ' The log must equal exactly one line of sender, colon and text, so an extra or duplicated
        ' message also fails the wait.
        WaitFor(Function() Find(Of ChatControl)(bob, chatControl).MessageLog.Text = "ann: hello" & Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Uses a fixed name in the shared temp folder, so a rerun overwrites the earlier file.
    ''' </summary>
    Private Shared Function TempFile(name As String, content As Byte()) As String
        Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), name)
        File.WriteAllBytes(path, content)
        Return path
    End Function

    <Fact>
    Public Sub ChatVideoSendsChatAndVideo()
        Dim ann As Form = SignIn(New ChatVideo.Form1(), "ann", "videonet")
        Dim bob As Form = SignIn(New ChatVideo.Form1(), "bob", "videonet")
        Chat(ann, bob, "ChatControl1")

        ' New Byte(199) gives indexes 0 to 199, a 200-byte file.
        Find(Of MediaControl)(ann, "MediaControl1").SendMedia(TempFile("movie.wmv", New Byte(199) {}))
        ' Single throws unless the media control holds exactly one player.
        Dim player As AxWindowsMediaPlayer = Find(Of MediaControl)(bob, "MediaControl1").Controls.OfType(Of AxWindowsMediaPlayer)().Single()
        WaitFor(Function() player.Text = "Playing movie.wmv")
        Assert.Equal("movie.wmv", Find(Of MediaControl)(bob, "MediaControl1").LineOne.Text)
        ann.Dispose()
        bob.Dispose()
    End Sub

    <Fact>
    Public Sub WindowsApplication1SendsChatFilesAndPictures()
        Dim ann As Form = SignIn(New WindowsApplication1.Form1(), "ann", "appnet")
        Dim bob As Form = SignIn(New WindowsApplication1.Form1(), "bob", "appnet")
        Chat(ann, bob, "ChatControl2")

        Dim received As Packet = Nothing
        ' Subscribes before sending so the event cannot be missed; the lambda stores into the
        ' local that WaitFor then polls.
        AddHandler Find(Of FileControl)(bob, "FileControl2").FileReceived, Sub(s, e) received = e.Packet
        Find(Of FileControl)(ann, "FileControl2").SendFile(TempFile("notes.txt", Encoding.UTF8.GetBytes("some notes")))
        WaitFor(Function() received IsNot Nothing)
        ' Joins sender, file name and content with spaces so one assertion checks all three.
        Assert.Equal("ann notes.txt some notes", received.senderNodeName & " " & received.fileName & " " & New StreamReader(received.stream).ReadToEnd())

        Dim picture As String = Path.Combine(Path.GetTempPath(), "square.png")
        Using bitmap As New System.Drawing.Bitmap(4, 4)
            bitmap.Save(picture)
        End Using
        Assert.True(Find(Of PictureControl)(ann, "PictureControl2").Enabled)
        Find(Of PictureControl)(ann, "PictureControl2").SendPicture(picture)
        Dim shown As PictureBox = Find(Of PictureControl)(bob, "PictureControl2").Controls.OfType(Of PictureBox)().Single()
        WaitFor(Function() shown.Image IsNot Nothing)
        ' Width 4 matches the 4x4 bitmap saved above, showing bob received and decoded the
        ' picture.
        Assert.Equal(4, shown.Image.Width)
        ann.Dispose()
        bob.Dispose()
    End Sub
End Class
