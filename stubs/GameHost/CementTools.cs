// Stand-in for the mod loader's CementTools: the CementMod base class and
// InputManager.onInput(key).bind(callback); the host presses a key for an actor with
// InputManager.onInput(key).press(actor), which calls the bound callbacks.
using System;
using System.Collections.Generic;
using Femur;

namespace CementTools
{
    public class CementMod
    {
    }
}

namespace CementTools.Modules.InputModule
{
    public class KeyInput
    {
        readonly List<Action<Actor>> callbacks = new List<Action<Actor>>();

        // The mod binds in every Update: a callback already bound (same method, same object) is kept once.
        public void bind(Action<Actor> callback)
        {
            if (!callbacks.Contains(callback))
                callbacks.Add(callback);
        }

        // The host's side: the key is pressed for this actor.
        public void press(Actor actor)
        {
            foreach (Action<Actor> callback in callbacks)
                callback(actor);
        }
    }

    public static class InputManager
    {
        static readonly Dictionary<string, KeyInput> keys = new Dictionary<string, KeyInput>();

        public static KeyInput onInput(string key)
        {
            KeyInput input;
            if (!keys.TryGetValue(key, out input))
                keys[key] = input = new KeyInput();
            return input;
        }
    }
}
