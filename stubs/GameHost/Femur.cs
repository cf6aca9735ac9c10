// Stand-in for the game's Femur.Actor: its primaryColor, transform and Laugh (counted in laughs).
using UnityEngine;

namespace Femur
{
    public class Actor : Object
    {
        public Color primaryColor;
        public Transform transform = new Transform();
        public int laughs;

        public void Laugh()
        {
            laughs++;
        }
    }
}
