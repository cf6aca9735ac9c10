/*
 * Drives the tester mod directly by calling Awake and Update and pressing backspace through
 * InputManager, then reads actor fields and the static GameplayModifiers values to check the
 * result.
 */
using CementTools.Modules.InputModule;
using Femur;
using GB.Game.Gameplay;
using UnityEngine;
using Xunit;

public class ModTests
{
    // Each Update binds backspace to Hulk and makes every actor laugh; Awake binds nothing.
    [Fact]
    public void UpdateBindsBackspaceToHulkAndEveryActorLaughs()
    {
        Actor pressed = new Actor(), other = new Actor();
        tester mod = new tester();
        mod.Awake();
        InputManager.onInput("backspace").press(pressed);
        Assert.Equal(new Vector3(1, 1, 1), pressed.transform.localScale);

        mod.Update();
        mod.Update();
        InputManager.onInput("backspace").press(pressed);

        // Two Update calls give two laughs each, and the actor that was never pressed laughs as
        // often as the pressed one.
        Assert.Equal(new[] { 2, 2 }, new[] { pressed.laughs, other.laughs });
        Assert.Equal(Color.green, pressed.primaryColor);
        Assert.Equal(new Vector3(2, 2, 2), pressed.transform.localScale);
        Assert.Equal(default(Color), other.primaryColor);
        Assert.Equal(new Vector3(1, 1, 1), other.transform.localScale);
        // These multipliers are static, so they hold whatever the two Updates and the later press
        // left in them.
        Assert.Equal(new float[] { 2, 5, 7, 5 }, new[] { GameplayModifiers.jumpForceMul,
            GameplayModifiers.throwStrengthMul, GameplayModifiers.punchStrengthMul, GameplayModifiers.moveSpeedMul });
    }
}
