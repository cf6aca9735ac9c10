using System;
using CementTools;
using UnityEngine;
using Femur;

public class tester : CementMod
{
    public void Awake()
    {
       
     }

    public void Update()
    {
       

        // FindObjectsOfType rescans the scene every frame, so newly spawned actors also laugh.
        foreach (Actor actor in UnityEngine.Object.FindObjectsOfType<Actor>())
        {
            
            actor.Laugh();
        }
    }
}
