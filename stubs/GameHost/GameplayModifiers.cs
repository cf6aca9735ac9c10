// Stand-in for the game's GB.Game.Gameplay.GameplayModifiers: the four multipliers the mod sets.
namespace GB.Game.Gameplay
{
    public static class GameplayModifiers
    {
        public static float jumpForceMul = 1;
        public static float throwStrengthMul = 1;
        public static float punchStrengthMul = 1;
        public static float moveSpeedMul = 1;
    }
}
