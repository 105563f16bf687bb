Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports EVRITRO.VistaP2P.WPF
Imports System.Windows.Media.Media3D
Imports System.Collections
Imports EVRITRO.VistaP2P.Common
Imports EVRITRO.VistaP2P.WPF.Media

Partial Public Class Window1
    Inherits Window

    ''' <summary>
    ''' m3DObject and m2DControl are parallel lists. Index i in one matches index i in the other, so
    ''' entries must only be added through Add.
    ''' </summary>
    Private m3DObject As ArrayList
    Private m2DControl As ArrayList

    Public Sub New()
        InitializeComponent()
        Me.UpdateLayout()

        ComponentCanvas.Visibility = Windows.Visibility.Hidden

        m2DControl = New ArrayList()
        m3DObject = New ArrayList()

        Dim ax As New Media3D.Vector3D(0, 1, 0)
        Dim ra As New Media3D.AxisAngleRotation3D(ax, -15)
        ' Each button turns about the Y axis around the point (12, 0, 0). The angles grow from -15
        ' to -62, so later buttons are tilted further. The call order sets the list indexes.
        Add(mSendPicture, mSendPicture.Width, mSendPicture.Height, New Media3D.Point3D(-15, 0, -14), New RotateTransform3D(ra, New Media3D.Point3D(12, 0, 0)))

        ax = New Media3D.Vector3D(0, 1, 0)
        ra = New Media3D.AxisAngleRotation3D(ax, -25)
        Add(mSendAudio, mSendAudio.Width, mSendAudio.Height, New Media3D.Point3D(-13, 1.5, -14), New RotateTransform3D(ra, New Media3D.Point3D(12, 0, 0)))

        ax = New Media3D.Vector3D(0, 1, 0)
        ra = New Media3D.AxisAngleRotation3D(ax, -40)
        Add(mSendVideo, mSendVideo.Width, mSendVideo.Height, New Media3D.Point3D(-13, 3, -13), New RotateTransform3D(ra, New Media3D.Point3D(12, 0, 0)))

        ax = New Media3D.Vector3D(0, 1, 0)
        ra = New Media3D.AxisAngleRotation3D(ax, -62)
        Add(mSendFile, mSendFile.Width, mSendFile.Height, New Media3D.Point3D(-13, 4.5, -10), New RotateTransform3D(ra, New Media3D.Point3D(12, 0, 0)))

        'Receiving content
        AddHandler pictureControl1.PictureReceived, AddressOf _PictureReceived
        ' Bind the media controls to the viewers' MediaElements so received audio and video play
        ' in those viewers.
        mediaVideoControl.MediaElement = mMediaVideoViewPort.MediaElement
        AddHandler mediaVideoControl.StartPlayChanged, AddressOf _StartVideoPlayChanged
        mediaAudioControl.MediaElement = mMediaAudioViewPort.MediaElement
        AddHandler mediaAudioControl.StartPlayChanged, AddressOf _StartAudioPlayChanged
    End Sub

    ''' <summary>
    ''' Only one of the video viewer, the audio viewer and the picture is visible at a time.
    ''' </summary>
    Private Sub _StartVideoPlayChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.mMediaVideoViewPort.Visibility = Windows.Visibility.Visible
        Me.mMediaAudioViewPort.Visibility = Windows.Visibility.Hidden
        Me.mImage.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub _StartAudioPlayChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.mMediaVideoViewPort.Visibility = Windows.Visibility.Hidden
        Me.mMediaAudioViewPort.Visibility = Windows.Visibility.Visible
        Me.mImage.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub _PictureReceived(ByVal sender As Object, ByVal e As PictureChangedEventArgs) Handles pictureControl1.PictureReceived
        Me.mMediaAudioViewPort.Visibility = Windows.Visibility.Hidden
        Me.mMediaVideoViewPort.Visibility = Windows.Visibility.Hidden
        Me.mImage.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Places a 2D visual on a plane in buttonViewport. Hit tests map a clicked plane back to its
    ''' visual by index, so the visual must be a Button.
    ''' </summary>
    Public Sub Add(ByVal visual As Visual, ByVal width As Double, ByVal height As Double, ByVal pos As Point3D, ByVal trans As Transform3D)
        ' The visual is appended here and its model at the end, keeping both lists in step.
        m2DControl.Add(visual)

        Dim plane As New Plane
        Dim scale As Double = 1 / 10
        ' Dividing the size by 10 gives 3D units. A 100 x 40 button becomes a 10 x 4 plane centred
        ' on pos, e.g. X from pos.X - 5 to pos.X + 5.
        plane.UpperLeft = New Point3D(pos.X + scale * -width / 2, pos.Y + scale * -height / 2, pos.Z)
        plane.LowerRight = New Point3D(pos.X + scale * width / 2, pos.Y + scale * height / 2, pos.Z)

        Dim visualForPlane As New ModelVisual3D()

        Dim model3DGroup As New Model3DGroup()
        ' create the geometry model.
        Dim geoModel As New GeometryModel3D(plane.Mesh, New DiffuseMaterial(New SolidColorBrush(Colors.Green)))

        geoModel.Transform = trans

        'Add visual data
        Dim rootMaterial As New DiffuseMaterial(New VisualBrush(visual))
        ' The VisualBrush replaces the green material, so the plane shows the live button.
        geoModel.Material = rootMaterial

        model3DGroup.Children.Add(geoModel)
        visualForPlane.Content = model3DGroup

        m3DObject.Add(geoModel)

        buttonViewport.Children.Add(visualForPlane)
    End Sub

    ''' <summary>
    ''' Forwards a click on a 3D plane to the Button at the same index.
    ''' </summary>
    Protected Sub OnButtonViewPortMouseDown(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Retrieve the coordinate of the mouse position.
        Dim pt As Point = CType(e, System.Windows.Input.MouseButtonEventArgs).GetPosition(buttonViewport)

        ' Perform the hit test. The mouse position is passed in and a
        ' HitTestResultCallback (Me.HTResult) function is specified to
        ' report the result. Also the output of the function is defined to
        ' return a HitTestResultBehavior.
        Dim pointparams As New PointHitTestParameters(pt)

        ' Clear hit first. HTResult only sets it when the result is a RayHitTestResult, so a miss
        ' leaves Nothing.
        hit = Nothing
        ' HTResult returns Stop, so only the first result reported is checked.
        VisualTreeHelper.HitTest(buttonViewport, Nothing, New HitTestResultCallback(AddressOf HTResult), pointparams)

        For i As Integer = 0 To m3DObject.Count - 1
            If Object.Equals(m3DObject.Item(i), hit) Then
                hit = Nothing
                Dim hitButton As Button = m2DControl(i)
                ' Re-raises the same mouse event arguments on the real button.
                hitButton.RaiseEvent(e)
            End If
        Next
    End Sub

    ' look for and cache a reference to a GeometryModel3D.
    Dim hit As GeometryModel3D

    ' Return the result of the hit test to the callback.
    Function HTResult(ByVal rawresult As HitTestResult) As HitTestResultBehavior
        ' Remember to use System.windows.media.media3d.
        Dim rayResult As System.Windows.Media.Media3D.RayHitTestResult = CType(rawresult, System.Windows.Media.Media3D.RayHitTestResult)

        ' Is the object hit by the ray a 3D object?
        If rayResult IsNot Nothing Then
            ' Determine if one of the GeometryModel3D objects created in Add
            ' is the hit model of the RayHitTestResult (i.e. the model
            ' intersected by the hit test.)
            Dim found As Boolean = False
            For i As Integer = 0 To m3DObject.Count - 1
                If Object.Equals(m3DObject.Item(i), rayResult.ModelHit) Then
                    hit = CType(rayResult.ModelHit, GeometryModel3D)
                    found = True
                End If
            Next
            If Not found Then
                hit = Nothing
            End If
        End If

        ' Tell the results return class whether to continue or stop
        ' hit testing. Hit testing can be stopped when a specific
        ' hit has been encountered. For example, hit testing can be
        ' stopped when the first object has been encountered instead
        ' of waiting for comparing to every object that is hit.
        ' Returning stop here simply stops the hit test.

        Return HitTestResultBehavior.Stop
    End Function

    Protected Sub OnButtonViewPortMouseLeave(ByVal sender As Object, ByVal e As RoutedEventArgs)

    End Sub

    Dim hitButton As Button
    Protected Sub hitButton_MouseEnter(ByVal sender As Object, ByVal e As RoutedEventArgs)

    End Sub

    Private lastHit As GeometryModel3D
    Private leaving As Boolean
    ''' <summary>
    ''' Forwards mouse entry to the button whose plane is under the pointer.
    ''' </summary>
    Protected Sub OnButtonViewPortMouseEnter(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Retrieve the coordinate of the mouse position.
        Dim pt As Point = CType(e, System.Windows.Input.MouseEventArgs).GetPosition(buttonViewport)

        ' Perform the hit test. The mouse position is passed in and a
        ' HitTestResultCallback (Me.HTResult) function is specified to
        ' report the result. Also the output of the function is defined to
        ' return a HitTestResultBehavior.
        Dim pointparams As New PointHitTestParameters(pt)

        hit = Nothing
        VisualTreeHelper.HitTest(buttonViewport, Nothing, New HitTestResultCallback(AddressOf HTResult), pointparams)

        ' Act only when something is hit and it differs from lastHit.
        If Not Object.Equals(hit, lastHit) And hit IsNot Nothing Then
            ' A set leaving flag swallows this one event and is then cleared.
            If leaving Then
                leaving = False
                Exit Sub
            End If
            For i As Integer = 0 To m3DObject.Count - 1
                If Object.Equals(m3DObject.Item(i), hit) Then
                    hitButton = m2DControl(i)
                    hitButton.RaiseEvent(e)
                End If
            Next
            lastHit = hit
        End If
    End Sub

    Protected Sub OnButtonViewPortMouseMove(ByVal sender As Object, ByVal e As RoutedEventArgs)
    End Sub

End Class
