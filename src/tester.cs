/*
 * On backspace input, this raises the game's movement and strength multipliers and turns the
 * passed actor green at double size; each frame it also binds that input and makes every actor in
 * the scene laugh.
 */
using CementTools;
using Femur;
using CementTools.Modules.InputModule;
using UnityEngine;
using System;
using GB.Game.Gameplay;
public partial class tester : CementMod
{
    public Femur.Actor actor;
    private void AssignCallback()
    {
        InputManager.onInput("backspace").bind(new Action<Femur.Actor>(Hulk));
    }
    public void Hulk(Femur.Actor beast)
    {
        // These multipliers are set on the type rather than on beast, so they affect every actor,
        // not only this one.
        GameplayModifiers.jumpForceMul = 2;
        GameplayModifiers.throwStrengthMul = 5;
        GameplayModifiers.punchStrengthMul = 7;
        GameplayModifiers.moveSpeedMul = 5;
        beast.primaryColor = Color.green;
        beast.transform.localScale = new Vector3(2,2,2);

    }
    public void Awake()
    {
        
    }
    public void Update()
    {
        AssignCallback();

        foreach (Actor actor in UnityEngine.Object.FindObjectsOfType<Actor>())
        {
            
            actor.Laugh();
        }
    }
}
