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
        Me.splitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.splitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.splitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.NetworkManager1 = New EVRITRO.VistaP2P.Win.Network.NetworkManager()
        Me.MediaControl1 = New EVRITRO.VistaP2P.Win.Media.MediaControl()
        Me.ChatControl1 = New EVRITRO.VistaP2P.Win.Chat.ChatControl()
        Me.splitContainer2.Panel1.SuspendLayout()
        Me.splitContainer2.SuspendLayout()
        Me.splitContainer1.Panel1.SuspendLayout()
        Me.splitContainer1.Panel2.SuspendLayout()
        Me.splitContainer1.SuspendLayout()
        Me.splitContainer3.Panel1.SuspendLayout()
        Me.splitContainer3.Panel2.SuspendLayout()
        Me.splitContainer3.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitContainer2
        '
        Me.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer2.Name = "splitContainer2"
        '
        'splitContainer2.Panel1
        '
        Me.splitContainer2.Panel1.Controls.Add(Me.NetworkManager1)
        Me.splitContainer2.Size = New System.Drawing.Size(686, 145)
        Me.splitContainer2.SplitterDistance = 403
        Me.splitContainer2.TabIndex = 0
        '
        'splitContainer1
        '
        Me.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer1.Name = "splitContainer1"
        Me.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitContainer1.Panel1
        '
        Me.splitContainer1.Panel1.Controls.Add(Me.splitContainer2)
        '
        'splitContainer1.Panel2
        '
        Me.splitContainer1.Panel2.Controls.Add(Me.splitContainer3)
        Me.splitContainer1.Size = New System.Drawing.Size(686, 545)
        Me.splitContainer1.SplitterDistance = 145
        Me.splitContainer1.TabIndex = 1
        '
        'splitContainer3
        '
        Me.splitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer3.Name = "splitContainer3"
        '
        'splitContainer3.Panel1
        '
        Me.splitContainer3.Panel1.Controls.Add(Me.ChatControl1)
        '
        'splitContainer3.Panel2
        '
        Me.splitContainer3.Panel2.Controls.Add(Me.MediaControl1)
        Me.splitContainer3.Size = New System.Drawing.Size(686, 396)
        Me.splitContainer3.SplitterDistance = 320
        Me.splitContainer3.TabIndex = 0
        '
        'NetworkManager1
        '
        Me.NetworkManager1.Audio = Nothing
        Me.NetworkManager1.BackColor = System.Drawing.Color.DarkBlue
        Me.NetworkManager1.Chat = Me.ChatControl1
        Me.NetworkManager1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NetworkManager1.File = Nothing
        Me.NetworkManager1.Location = New System.Drawing.Point(0, 0)
        Me.NetworkManager1.Name = "NetworkManager1"
        Me.NetworkManager1.Padding = New System.Windows.Forms.Padding(5)
        Me.NetworkManager1.Picture = Nothing
        Me.NetworkManager1.ShadowVisible = True
        Me.NetworkManager1.Size = New System.Drawing.Size(403, 145)
        Me.NetworkManager1.TabIndex = 0
        Me.NetworkManager1.Video = Me.MediaControl1
        '
        'MediaControl1
        '
        Me.MediaControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MediaControl1.Location = New System.Drawing.Point(0, 0)
        Me.MediaControl1.Name = "MediaControl1"
        Me.MediaControl1.Size = New System.Drawing.Size(362, 396)
        Me.MediaControl1.TabIndex = 0
        '
        'ChatControl1
        '
        Me.ChatControl1.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ChatControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChatControl1.Location = New System.Drawing.Point(0, 0)
        Me.ChatControl1.Margin = New System.Windows.Forms.Padding(5)
        Me.ChatControl1.Name = "ChatControl1"
        Me.ChatControl1.Padding = New System.Windows.Forms.Padding(5)
        Me.ChatControl1.Size = New System.Drawing.Size(320, 396)
        Me.ChatControl1.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 545)
        Me.Controls.Add(Me.splitContainer1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.splitContainer2.Panel1.ResumeLayout(False)
        Me.splitContainer2.ResumeLayout(False)
        Me.splitContainer1.Panel1.ResumeLayout(False)
        Me.splitContainer1.Panel2.ResumeLayout(False)
        Me.splitContainer1.ResumeLayout(False)
        Me.splitContainer3.Panel1.ResumeLayout(False)
        Me.splitContainer3.Panel2.ResumeLayout(False)
        Me.splitContainer3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents splitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents NetworkManager1 As EVRITRO.VistaP2P.Win.Network.NetworkManager
    Friend WithEvents ChatControl1 As EVRITRO.VistaP2P.Win.Chat.ChatControl
    Friend WithEvents MediaControl1 As EVRITRO.VistaP2P.Win.Media.MediaControl
    Private WithEvents splitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents splitContainer3 As System.Windows.Forms.SplitContainer
End Class
