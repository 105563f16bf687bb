/*
 * Shows the media player from the markup as a texture on a flat 3D rectangle in the control's
 * viewport, and tilts that rectangle from two slider values. The constructor builds the rectangle
 * once. Each slider handler stores its own angle, then rebuilds one shared transform from both
 * stored angles, so moving one slider keeps the other's tilt.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Media3D;
using System.Windows.Threading;

namespace EVRITRO.VistaP2P.WPF
{
    public partial class MediaElementViewPort : UserControl
    {
        private ModelVisual3D mMediaElementModel;
        /// <summary>
        /// The starting values -10 and 10 make both rotation angles in the handlers 0 degrees.
        /// </summary>
        private double mVertAngle, mHorzAngle;
        public MediaElement MediaElement
        {
            get
            {
                return mVideoPlayer;
            }
        }

        public MediaElementViewPort()
        {
            InitializeComponent();

            Plane plane = new Plane();
            mMediaElementModel = new ModelVisual3D();

            // These corners give a 12.8 by 9.6 rectangle centred on the origin, a 4:3 shape.
            plane.UpperLeft = new Point3D(-6.4, -4.8, 0.0);
            plane.LowerRight = new Point3D(6.4, 4.8, 0.0);

            // The brush paints the player's live rendering, so the video plays on the rectangle.
            VisualBrush viewportVisualBrush = new VisualBrush(mVideoPlayer);
            MaterialGroup materials = new MaterialGroup();
            materials.Children.Add(new DiffuseMaterial(viewportVisualBrush));

            GeometryModel3D model = new GeometryModel3D(plane.Mesh, new DiffuseMaterial(new SolidColorBrush(Colors.Black)));
            // The group holding the video brush replaces the black material passed to the
            // constructor.
            model.Material = materials;
            mMediaElementModel.Content = model;
            mainViewport.Children.Add(mMediaElementModel);

            mVertAngle = -10.0f;
            mHorzAngle = 10;
        }

        protected void OnFailedVideo(object sender, RoutedEventArgs e) {
            // A failed load closes the player.
            MediaElement.Close();
        }

        protected void OnEndedVideo(object sender, RoutedEventArgs e)
        {
        }
        
        protected void OnBufferStartVideo(object sender, RoutedEventArgs e)
        {
        }

        protected void OnBufferEndVideo(object sender, RoutedEventArgs e)
        {
        }

        protected void OnSliderChangedVert(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // The value is negated before storing: a slider value of 12 stores -12, giving (-12 +
            // 10) * 5 = -10 degrees about the (-1, 0, 0) axis.
            mVertAngle = -e.NewValue;
            // Skips the transform while the model does not exist yet.
            if (mMediaElementModel != null)
            {
                // Each slider unit past the start value is 5 degrees: a horizontal value of 12
                // turns the rectangle (12 - 10) * 5 = 10 degrees about the vertical axis through
                // (5, 0, 0).
                Rotation3D rotY = new AxisAngleRotation3D(new Vector3D(0, 1, 0), (mHorzAngle - 10) * 5);
                Rotation3D rotX = new AxisAngleRotation3D(new Vector3D(-1, 0, 0), (mVertAngle + 10) * 5);
                Transform3D transY = new RotateTransform3D(rotY, new Point3D(5, 0, 0));
                Transform3D transX = new RotateTransform3D(rotX, new Point3D(0, -5, 0));
                Transform3DGroup transGroup = new Transform3DGroup();
                // The Y rotation is added first, so it applies before the X tilt.
                transGroup.Children.Add(transY);
                transGroup.Children.Add(transX);

                mMediaElementModel.Transform = transGroup;
            }
        }
        protected void OnSliderChangedHorz(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            mHorzAngle = e.NewValue;
            if (mMediaElementModel != null)
            {
                Rotation3D rotY = new AxisAngleRotation3D(new Vector3D(0, 1, 0), (mHorzAngle - 10) * 5);
                Rotation3D rotX = new AxisAngleRotation3D(new Vector3D(-1, 0, 0), (mVertAngle + 10) * 5);
                Transform3D transY = new RotateTransform3D(rotY, new Point3D(5, 0, 0));
                Transform3D transX = new RotateTransform3D(rotX, new Point3D(0, -5, 0));
                Transform3DGroup transGroup = new Transform3DGroup();
                transGroup.Children.Add(transY);
                transGroup.Children.Add(transX);

                mMediaElementModel.Transform = transGroup;
            }
        }
    }
}
