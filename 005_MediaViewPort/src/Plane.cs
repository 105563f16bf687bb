/*
 * Builds a flat four-corner mesh between two opposite corner points, with normals, texture
 * coordinates and two triangles, for use as a textured surface. The setters only store new corners
 * and set a dirty flag. The Mesh getter rebuilds the geometry on the first read after a change and
 * otherwise returns the same instance.
 */
using System.Windows;
using System.Windows.Media.Media3D;

public class Plane
{
    private Point3D upperLeft;
    private Point3D lowerRight;
    private MeshGeometry3D mesh;
    /// <summary>
    /// Starts true, so the first Mesh read builds the default unit square.
    /// </summary>
    private bool planeChanged;

    public Plane() {
        upperLeft = new Point3D(0, 0, 0);
        lowerRight = new Point3D(1, 1, 0);
        planeChanged = true;
    }

    public Point3D UpperLeft {
        set
        {
            // An equal value keeps the cached mesh.
            if (value != upperLeft) {
                upperLeft = value;
                planeChanged = true;
            }
        }
    }

    public Point3D LowerRight
    {
        set
        {
            if (value != lowerRight)
            {
                lowerRight = value;
                planeChanged = true;
            }
        }
    }

    public MeshGeometry3D Mesh
    {
        get
        {
            if (planeChanged)
            {
                mesh = new MeshGeometry3D();
                double top = upperLeft.Y;
                // This reduces to lowerRight.Y; right and rightZ likewise equal the lowerRight
                // coordinates.
                double bottom = top + lowerRight.Y - upperLeft.Y;
                double left = upperLeft.X;
                double right = left + lowerRight.X - upperLeft.X;
                double leftZ = upperLeft.Z;
                double rightZ = leftZ + lowerRight.Z - upperLeft.Z;

                // add four corners
                mesh.Positions.Add(new System.Windows.Media.Media3D.Point3D(left, top, leftZ));
                mesh.Positions.Add(new System.Windows.Media.Media3D.Point3D(right, top, rightZ));
                mesh.Positions.Add(new System.Windows.Media.Media3D.Point3D(left, bottom, leftZ));
                mesh.Positions.Add(new System.Windows.Media.Media3D.Point3D(right, bottom, rightZ));

                // add normals to have light on it
                System.Windows.Media.Media3D.Vector3D normal = System.Windows.Media.Media3D.Vector3D.CrossProduct(lowerRight - upperLeft, new System.Windows.Media.Media3D.Vector3D(0, 1, 0));

                // The normal is not normalized: for corners (-6.4, -4.8, 0) and (6.4, 4.8, 0), the
                // diagonal (12.8, 9.6, 0) crossed with (0, 1, 0) gives (0, 0, 12.8), along +Z.
                mesh.Normals.Add(normal);
                mesh.Normals.Add(normal);
                mesh.Normals.Add(normal);
                mesh.Normals.Add(normal);

                // add coordinates for texture mapping
                mesh.TextureCoordinates.Add(new System.Windows.Point(0, 1));
                // Corner 0, at the lower Y, gets v = 1, so the image stands upright when Y points
                // up.
                mesh.TextureCoordinates.Add(new System.Windows.Point(1, 1));
                mesh.TextureCoordinates.Add(new System.Windows.Point(0, 0));
                mesh.TextureCoordinates.Add(new System.Windows.Point(1, 0));

                // add two triangles
                mesh.TriangleIndices.Add(0);
                mesh.TriangleIndices.Add(1);
                mesh.TriangleIndices.Add(2);
                mesh.TriangleIndices.Add(3);
                mesh.TriangleIndices.Add(2);
                mesh.TriangleIndices.Add(1);

                // For those corners, triangles 0,1,2 and 3,2,1 run counter-clockwise seen from +Z,
                // the normal's side.
                planeChanged = false;
            }

            return mesh;
        }
    }
}
