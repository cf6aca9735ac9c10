// Stand-in for the game engine's UnityEngine types the mod uses:
// Color.green, Vector3, Transform.localScale and Object.FindObjectsOfType<T>.
using System.Collections.Generic;
using System.Linq;

namespace UnityEngine
{
    public struct Color
    {
        public float r, g, b, a;
        public Color(float r, float g, float b, float a) { this.r = r; this.g = g; this.b = b; this.a = a; }
        public static Color green { get { return new Color(0, 1, 0, 1); } }
        public override string ToString() { return string.Format("RGBA({0:F3}, {1:F3}, {2:F3}, {3:F3})", r, g, b, a); }
    }

    public struct Vector3
    {
        public float x, y, z;
        public Vector3(float x, float y, float z) { this.x = x; this.y = y; this.z = z; }
        public override string ToString() { return string.Format("({0:F1}, {1:F1}, {2:F1})", x, y, z); }
    }

    public class Transform
    {
        public Vector3 localScale = new Vector3(1, 1, 1);
    }

    // Every object made joins the scene, so FindObjectsOfType finds it.
    public class Object
    {
        static readonly List<Object> scene = new List<Object>();

        public Object() { scene.Add(this); }

        public static T[] FindObjectsOfType<T>() where T : Object
        {
            return scene.OfType<T>().ToArray();
        }
    }
}
