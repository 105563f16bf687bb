<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer
        Me.FileControl2 = New EVRITRO.VistaP2P.Win.File.FileControl
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.ChatControl2 = New EVRITRO.VistaP2P.Win.Chat.ChatControl
        Me.PictureControl2 = New EVRITRO.VistaP2P.Win.Picture.PictureControl
        Me.NetworkManager2 = New EVRITRO.VistaP2P.Win.Network.NetworkManager
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.SplitContainer6)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer4.Size = New System.Drawing.Size(711, 506)
        Me.SplitContainer4.SplitterDistance = 176
        Me.SplitContainer4.TabIndex = 0
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.NetworkManager2)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.FileControl2)
        Me.SplitContainer6.Size = New System.Drawing.Size(711, 176)
        Me.SplitContainer6.SplitterDistance = 346
        Me.SplitContainer6.TabIndex = 0
        '
        'FileControl2
        '
        Me.FileControl2.BackColor = System.Drawing.Color.DarkBlue
        Me.FileControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileControl2.Location = New System.Drawing.Point(0, 0)
        Me.FileControl2.Name = "FileControl2"
        Me.FileControl2.Padding = New System.Windows.Forms.Padding(5)
        Me.FileControl2.Size = New System.Drawing.Size(361, 176)
        Me.FileControl2.TabIndex = 0
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.ChatControl2)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.PictureControl2)
        Me.SplitContainer5.Size = New System.Drawing.Size(711, 326)
        Me.SplitContainer5.SplitterDistance = 346
        Me.SplitContainer5.TabIndex = 0
        '
        'ChatControl2
        '
        Me.ChatControl2.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ChatControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChatControl2.Location = New System.Drawing.Point(0, 0)
        Me.ChatControl2.Margin = New System.Windows.Forms.Padding(5)
        Me.ChatControl2.Name = "ChatControl2"
        Me.ChatControl2.Padding = New System.Windows.Forms.Padding(5)
        Me.ChatControl2.Size = New System.Drawing.Size(346, 326)
        Me.ChatControl2.TabIndex = 0
        '
        'PictureControl2
        '
        Me.PictureControl2.BackColor = System.Drawing.Color.DarkBlue
        Me.PictureControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureControl2.Enabled = False
        Me.PictureControl2.Location = New System.Drawing.Point(0, 0)
        Me.PictureControl2.Name = "PictureControl2"
        Me.PictureControl2.Padding = New System.Windows.Forms.Padding(5)
        Me.PictureControl2.ShadowVisible = True
        Me.PictureControl2.Size = New System.Drawing.Size(361, 326)
        Me.PictureControl2.TabIndex = 0
        '
        'NetworkManager2
        '
        Me.NetworkManager2.Audio = Nothing
        Me.NetworkManager2.BackColor = System.Drawing.Color.DarkBlue
        Me.NetworkManager2.Chat = Me.ChatControl2
        Me.NetworkManager2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NetworkManager2.File = Me.FileControl2
        Me.NetworkManager2.Location = New System.Drawing.Point(0, 0)
        Me.NetworkManager2.Name = "NetworkManager2"
        Me.NetworkManager2.Padding = New System.Windows.Forms.Padding(5)
        Me.NetworkManager2.Picture = Me.PictureControl2
        Me.NetworkManager2.ShadowVisible = True
        Me.NetworkManager2.Size = New System.Drawing.Size(346, 176)
        Me.NetworkManager2.TabIndex = 0
        Me.NetworkManager2.Video = Nothing
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(711, 506)
        Me.Controls.Add(Me.SplitContainer4)
        Me.Name = "Form1"
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents splitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents splitContainer3 As System.Windows.Forms.SplitContainer
    Private WithEvents splitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents NetworkManager1 As EVRITRO.VistaP2P.Win.Network.NetworkManager
    Friend WithEvents PictureControl1 As EVRITRO.VistaP2P.Win.Picture.PictureControl
    Friend WithEvents ChatControl1 As EVRITRO.VistaP2P.Win.Chat.ChatControl
    Friend WithEvents FileControl1 As EVRITRO.VistaP2P.Win.File.FileControl
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents ChatControl2 As EVRITRO.VistaP2P.Win.Chat.ChatControl
    Friend WithEvents FileControl2 As EVRITRO.VistaP2P.Win.File.FileControl
    Friend WithEvents PictureControl2 As EVRITRO.VistaP2P.Win.Picture.PictureControl
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents NetworkManager2 As EVRITRO.VistaP2P.Win.Network.NetworkManager

End Class
