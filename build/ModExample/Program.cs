// Example host for the game mod: the game's part on the stand-ins in stubs/GameHost.
// Two actors, the mod, Awake once, Update each frame, backspace pressed for actor 1 before frame 4.
using System;
using CementTools.Modules.InputModule;
using Femur;
using GB.Game.Gameplay;
using UnityEngine;

static class Program
{
    static void Main()
    {
        Actor[] actors = { new Actor { primaryColor = new Color(1, 0, 0, 1) }, new Actor { primaryColor = new Color(0, 0, 1, 1) } };
        tester mod = new tester();
        mod.Awake();
        for (int frame = 1; frame <= 4; frame++)
        {
            if (frame == 4)
            {
                Console.WriteLine("backspace pressed for actor 1");
                InputManager.onInput("backspace").press(actors[0]);
            }
            mod.Update();
            Console.WriteLine("frame {0}: multipliers jump {1} throw {2} punch {3} move {4}", frame,
                GameplayModifiers.jumpForceMul, GameplayModifiers.throwStrengthMul,
                GameplayModifiers.punchStrengthMul, GameplayModifiers.moveSpeedMul);
            for (int i = 0; i < actors.Length; i++)
                Console.WriteLine("  actor {0}: colour {1} scale {2} laughs {3}", i + 1,
                    actors[i].primaryColor, actors[i].transform.localScale, actors[i].laughs);
        }
    }
}
