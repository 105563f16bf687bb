Partial Public Class Window1
    Inherits System.Windows.Window
    
    Friend WithEvents messageBox As System.Windows.Controls.TextBox
    
    Friend WithEvents SendText As System.Windows.Controls.TextBox
    
    Friend WithEvents mMediaVideoViewPort As EVRITRO.VistaP2P.WPF.MediaElementViewPort
    
    Friend WithEvents mMediaAudioViewPort As EVRITRO.VistaP2P.WPF.MediaElementViewPort
    
    Friend WithEvents mImage As System.Windows.Controls.Image
    
    Friend WithEvents mBufferingVideo As System.Windows.Controls.Label
    
    Friend WithEvents mBufferingAudio As System.Windows.Controls.Label
    
    Friend WithEvents mFirstLine As System.Windows.Controls.Label
    
    Friend WithEvents mFirstLineBlock As System.Windows.Controls.Label
    
    Friend WithEvents mSecondLine As System.Windows.Controls.Label
    
    Friend WithEvents mSecondLineBlock As System.Windows.Controls.Label
    
    Friend WithEvents mThirdLine As System.Windows.Controls.Label
    
    Friend WithEvents mThirdLineBlock As System.Windows.Controls.Label
    
    Friend WithEvents btnSendText As System.Windows.Controls.Button
    
    Friend WithEvents textBoxUserName As System.Windows.Controls.TextBox
    
    Friend WithEvents textBoxNetworkName As System.Windows.Controls.TextBox
    
    Friend WithEvents textBoxPassword As System.Windows.Controls.TextBox
    
    Friend WithEvents btnJoinNetwork As System.Windows.Controls.Button
    
    Friend WithEvents lblStatus As System.Windows.Controls.Label
    
    Friend WithEvents noArt As System.Windows.Controls.Image
    
    Friend WithEvents mSendPicture As System.Windows.Controls.Button
    
    Friend WithEvents mSendAudio As System.Windows.Controls.Button
    
    Friend WithEvents mAudioLabel As System.Windows.Controls.Label
    
    Friend WithEvents mSendVideo As System.Windows.Controls.Button
    
    Friend WithEvents mVideoLabel As System.Windows.Controls.Label
    
    Friend WithEvents mSendFile As System.Windows.Controls.Button
    
    Friend WithEvents buttonViewport As System.Windows.Controls.Viewport3D
    
    Friend WithEvents ComponentCanvas As System.Windows.Controls.Canvas
    
    Friend WithEvents networkManager1 As EVRITRO.VistaP2P.WPF.Network.NetworkManager
    
    Friend WithEvents chatControl1 As EVRITRO.VistaP2P.WPF.Chat.ChatControl
    
    Friend WithEvents fileControl1 As EVRITRO.VistaP2P.WPF.File.FileControl
    
    Friend WithEvents pictureControl1 As EVRITRO.VistaP2P.WPF.Picture.PictureControl
    
    Friend WithEvents mediaVideoControl As EVRITRO.VistaP2P.WPF.Media.MediaControl
    
    Friend WithEvents mediaAudioControl As EVRITRO.VistaP2P.WPF.Media.MediaControl
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Advanced;component/window1.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub
End Class
