namespace Tester
{
    /// <summary>
    ///     Class for holding limits for the DMX buffer.
    /// </summary>
    public class DmxLimits
    {
        public byte[] Max;

        public byte[] Min;

        /// <summary>
        /// Min has one element while Max covers all 512 channels, each set to 255.
        /// </summary>
        public DmxLimits()
        {
            Min = new byte[1];
            Max = new byte[512];
            for (var i = 0; i < Max.Length; i++) Max[i] = 255;
        }
    }
}
