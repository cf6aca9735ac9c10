/*
 * Holds one Intel HEX record or one 64-byte page: data, its length byte, a 4-byte offset whose
 * bytes 2 and 3 carry the address, an extended offset and a checksum. Getters return the stored
 * arrays themselves, so changes made through them reach the page.
 */
using System.Linq;

namespace Tester
{
    public class IntelHexPage
    {
        private byte dataType;
        /// <summary>
        /// A new page starts as 64 bytes of 0xFF, the value left in every slot no record fills.
        /// </summary>
        private byte[] data = Enumerable.Repeat((byte)0xFF, 64).ToArray();
        private byte[] dimension = new byte[1];
        private byte[] offset = new byte[4];
        private readonly byte[] extendedOffeset = new byte[2];
        private byte[] checksum = new byte[2];

        public byte[] GetChecksum()
        {
            return checksum;
        }

        public byte[] GetData()
        {
            return data;
        }

        public byte GetDataType()
        {
            return dataType;
        }

        public byte[] GetDimentsion()
        {
            return dimension;
        }

        public byte[] GetExtendedOffeset()
        {
            return extendedOffeset;
        }

        public byte[] GetOffset()
        {
            return offset;
        }

        public void SetChecksum(byte[] checksum)
        {
            this.checksum = checksum;
        }

        public void SetData(byte[] data)
        {
            this.data = data;
        }

        public void SetDataWithIndex(byte myData, int index)
        {
            // Indexes past the end of the data array are dropped without error.
            if (index < data.Length)
                data[index] = myData;
        }

        public void SetDataType(byte dataType)
        {
            this.dataType = dataType;
        }

        public void SetDimension(byte[] dimension)
        {
            this.dimension = dimension;
        }

        public void SetExtendedOffeset(byte extendedOffeset)
        {
            // Only the low byte is stored; byte 0 stays 0.
            this.extendedOffeset[1] = extendedOffeset;
        }

        public void SetOffset(byte[] offset)
        {
            this.offset = offset;
        }
    }
}
