/*
 * Sets a device's personality by pinning its ID bytes and passing them, with the send data and a
 * 10-byte receive buffer, to setDevicePersonality.
 */
using DMX_;
namespace Tester
{
    class Personality
    {
        private RDMfunctions myRDMfunctions = new RDMfunctions();

        unsafe public void set(byte[] Dev, byte[] Send_Data) // setta personality
        {
            fixed (byte* p = Dev)
            {
                byte[] PreceiveData = new byte[10];
                myRDMfunctions.setDevicePersonality(p, PreceiveData, Send_Data);
            }
        }
    }
}
