/*
 * Parses an Intel HEX text file into 64-byte pages. ReadFileHex reads the file as single-character
 * strings and walks the records from each ':' until a ';'; SetUpDataRecord turns each type 00
 * record into an IntelHexPage line and checks its checksum. Type 04 values are kept in
 * extendedOffset for the records after them, and records with a nonzero extended offset are also
 * collected as EEPROM data. CreatePages lays the other lines into 0xFF-filled pages and passes the
 * EEPROM list to PaseoPixelTester.SetEEdata.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Tester
{
    class ManageHexFile
    {

        private string[] intelHexFile;
        private List<IntelHexPage> myListOfHexLines;
        private readonly byte[] extendedOffset = new byte[2];
        PaseoPixelTester myTester;
        /// <summary>
        /// Created once per instance and only added to, so EEPROM records from earlier ReadFileHex
        /// calls stay in it.
        /// </summary>
        List<IntelHexPage> myListOfEEdata;
        public ManageHexFile(PaseoPixelTester myTester)
        {
            this.myTester = myTester;
            myListOfEEdata = new List<IntelHexPage>();
        }

        /// <summary>
        /// Builds enough 64-byte pages to cover the highest 16-bit address, places every data line
        /// into them, and passes collected EEPROM records to the tester.
        /// </summary>
        public List<IntelHexPage> CreatePages(List<IntelHexPage> myFirstList)
        {
            int numberOfPages = this.getNumberOfPages(myFirstList, 0, 0);

            List<IntelHexPage> myListOfPages = new List<IntelHexPage>();
            createNpages(myListOfPages, numberOfPages);

            insertDataInsidePage(myListOfPages, myFirstList);
            myTester.SetEEdata(myListOfEEdata);

            return myListOfPages;
        }

        private int getNumberOfPages(List<IntelHexPage> myFirstList, int lineNumber, int offsetCalculated)
        {
                // Returns the highest page index rather than a count; createNpages compensates by
                // looping with <=. Example: a top line ending at 0x01C7 gives 455/64 = 7, so pages 0
                // to 7 are created. The last byte of each line counts, as a line may cross a page.
                foreach (IntelHexPage line in myFirstList)
                {
                    byte[] offset = line.GetOffset();
                    int offsetTemp = (offset[2] * 256 + offset[3] + line.GetData().Length - 1) / 64;
                    if (offsetCalculated < offsetTemp)
                        offsetCalculated = offsetTemp;
                }
            
            return offsetCalculated;


        }

        private int getPageOffset(int numberOfPage)
        {
            return numberOfPage * 64;
        }

        private void createNpages(List<IntelHexPage> myListOfPages, int numberOfPages)
        {
            for (int i = 0; i <= numberOfPages; i++)
            {
                IntelHexPage tempPage = new IntelHexPage();
                byte[] pageOffset = new byte[4];

                // The address is kept big-endian in bytes 2 and 3: page 5 starts at 320, so byte 2
                // is 1 and byte 3 is 64.
                pageOffset[3] = (byte)(getPageOffset(i) % 256);
                pageOffset[2] = (byte)(getPageOffset(i) / 256);
                byte[] pageData = Enumerable.Repeat((byte)0xff, 64).ToArray();
                tempPage.SetOffset(pageOffset);
                tempPage.SetData(pageData);
                myListOfPages.Add(tempPage);
            }
        }

        private void insertDataInsidePage(List<IntelHexPage> myListOfPages, List<IntelHexPage> myListOfLines)
        {
            for (int i = 0; i < myListOfLines.Count; i++)
            {
                for (int j = 0; j < myListOfLines[i].GetData().Length; j++)
                {
                    // Lines with an extended offset are not placed here and reach the tester only
                    // through the EEPROM list, although getNumberOfPages still counts their
                    // addresses when sizing the page list.
                    if (myListOfLines[i].GetExtendedOffeset()[0] == 0 &&
                    myListOfLines[i].GetExtendedOffeset()[1] == 0)
                    {
                        // A line crossing a 64-byte boundary goes on into the next page.
                        int position = getPositionInsideThePage(myListOfLines[i].GetOffset()) + j;
                        // Example: an 8-byte line at 0x003C puts bytes 0 to 3 at page 0 positions
                        // 60 to 63; byte 4 gives position 64, which becomes page 1, index 0.
                        myListOfPages[getPageNumber(myListOfLines[i].GetOffset()) + position / 64].SetDataWithIndex(myListOfLines[i].GetData()[j],
                        position % 64);
                    }
                }
            }

        }

        private int getPageNumber(byte[] myOffset)
        {
            return ((myOffset[2] * 256 + myOffset[3]) / 64);
        }

        private int getPositionInsideThePage(byte[] myOffset)
        {
            return ((myOffset[2] * 256 + myOffset[3]) % 64);
        }

        public byte GetExtendedOffset()
        {
            return extendedOffset[1];
        }

        public List<IntelHexPage> GetFileHex()
        {
            return myListOfHexLines;
        }

        /// <summary>
        /// Counts the lines whose address lies in page pageNumber, from 64 × pageNumber up to the
        /// next page start, e.g. 128 to 191 for page 2. The loop stops at the first line beyond
        /// that page, so the list must be sorted by address.
        /// </summary>
        public int GetTheNumberOfPagesAfterThis(List<IntelHexPage> myFirstList, long pageNumber)
        {
            int pagesAfter = 0;
            foreach (IntelHexPage myPage in myFirstList)
            {
                long offset = myPage.GetOffset()[2] * 256 + myPage.GetOffset()[3];
                if (offset >= 64 * pageNumber)
                {
                    if (offset >= 64 * (pageNumber + 1))
                    {
                        break;
                    }
                    else
                    {
                        pagesAfter++;
                    }
                }
            }

            return pagesAfter;
        }

        /// <summary>
        /// Intel HEX checksum: the two's complement of the byte sum of length, address and data.
        /// The record type is not added, which fits type 00 records; offset bytes 0 and 1 are 0 as
        /// SetUpDataRecord leaves them. Example: data 01 02 at 0x0010 sums to 2 + 16 + 3 = 21,
        /// expecting 235.
        /// </summary>
        public bool IsCheckSumCorrect(IntelHexPage myPage)
        {
            byte sumRecord = 0;
            for (int i = 0; i < myPage.GetData().Length; i++)
            {
                sumRecord += myPage.GetData()[i];
            }

            int sumTotal = myPage.GetOffset()[0] + myPage.GetOffset()[1] +
                myPage.GetOffset()[2] + myPage.GetOffset()[3] + sumRecord + myPage.GetDimentsion()[0];
            sumTotal = (256 - (sumTotal % 256)) % 256;
            return (sumTotal == myPage.GetChecksum()[1]);
        }

        public List<IntelHexPage> ReadFileHex(string pathFile)
        {
            // Reads as many characters as the stream has bytes, so the file must use one byte per
            // character, as ASCII hex text does.
            BinaryReader myHexFile = new BinaryReader(File.Open(pathFile, FileMode.Open));

            long intelHexFileCoutn = myHexFile.BaseStream.Length;
            intelHexFile = new string[intelHexFileCoutn];
            myListOfHexLines = new List<IntelHexPage>();


            for (long i = 0; i < intelHexFileCoutn; i++)
            {
                intelHexFile[i] = myHexFile.ReadChar().ToString();
            }
            // Closed before parsing, so a bad line does not leave the file open.
            myHexFile.Close();

            for (long i = 0; i < intelHexFileCoutn; i++)
            {
                if (intelHexFile[i] == ";")
                {
                    break;
                }

                if (intelHexFile[i] == ":")
                {
                    // Only the second digit of the record type, 8 characters after the ':', is
                    // read; a record of any type other than 00 or 04, including end-of-file 01, is
                    // passed over.
                    switch (Convert.ToByte(intelHexFile[i + 8], 16))
                    {
                        case 0:
                            IntelHexPage mySlot = new IntelHexPage();
                            SetUpDataRecord(mySlot, i);
                            myListOfHexLines.Add(mySlot);
                            continue;
                        case 4:
                            // The record's two data bytes replace extendedOffset and apply to
                            // every data record that follows until the next type 04.
                            extendedOffset[0] = Convert.ToByte(intelHexFile[i + 9] + intelHexFile[i + 10], 16);
                            extendedOffset[1] = Convert.ToByte(intelHexFile[i + 11] + intelHexFile[i + 12], 16);
                            continue;
                        default:
                            continue;
                    }
                }
            }

            myHexFile.Close();
            return CreatePages(myListOfHexLines);
        }

        /// <summary>
        /// Field positions from the ':' at intelHexFileIndex: length at +1, address at +3, type at
        /// +7, data from +9, checksum right after the data. tempHex keeps its own data array and is
        /// used for the checksum check at the end.
        /// </summary>
        public void SetUpDataRecord(IntelHexPage record, long intelHexFileIndex)
        {
            // A non-hex digit makes Convert.ToByte throw FormatException, and a record cut short
            // reads past the end of the array.
            byte tempNumberOfBytesInTheLine =
                Convert.ToByte(intelHexFile[intelHexFileIndex + 1] + intelHexFile[intelHexFileIndex + 2], 16);

            IntelHexPage tempHex = new IntelHexPage();
            byte[] tempToCH = new byte[1];

            tempToCH[0] = tempNumberOfBytesInTheLine;
            record.SetDimension(tempToCH);
            tempHex.SetDimension(tempToCH);

            byte[] tempOffset = new byte[4];
            tempOffset[2] = Convert.ToByte(intelHexFile[intelHexFileIndex + 3] + intelHexFile[intelHexFileIndex + 4], 16);
            tempOffset[3] = Convert.ToByte(intelHexFile[intelHexFileIndex + 5] + intelHexFile[intelHexFileIndex + 6], 16);

            record.SetOffset(tempOffset);
            tempHex.SetOffset(tempOffset);

            int counter = 0;
            // The buffers hold exactly the record's bytes, whatever its length.
            byte[] data = Enumerable.Repeat<byte>(0xff, tempNumberOfBytesInTheLine).ToArray();
            byte[] tempData = new byte[tempNumberOfBytesInTheLine];
            for (int j = 0; j < tempNumberOfBytesInTheLine * 2; j += 2)
            {
                data[counter] = Convert.ToByte(intelHexFile[intelHexFileIndex + 9 + j] + intelHexFile[intelHexFileIndex + 10 + j], 16);
                tempData[counter] = Convert.ToByte(intelHexFile[intelHexFileIndex + 9 + j] + intelHexFile[intelHexFileIndex + 10 + j], 16);
                counter++;
            }

            record.SetData(data);
            tempHex.SetData(tempData);

            byte tempDataType = Convert.ToByte(intelHexFile[intelHexFileIndex + 7] + intelHexFile[intelHexFileIndex + 8], 16);
            record.SetDataType(tempDataType);
            tempHex.SetDataType(tempDataType);

            // Only the low byte of the last type 04 value reaches the record, so a record counts
            // as EEPROM data only when that low byte is nonzero.
            record.SetExtendedOffeset(GetExtendedOffset());
            tempHex.SetExtendedOffeset(GetExtendedOffset());

            byte[] checksumTemp = new byte[2];
            // With n data bytes the checksum pair sits at +9 + 2n; for n = 2 that is +13 and +14.
            checksumTemp[1] = Convert.ToByte(intelHexFile[intelHexFileIndex + 9 + tempNumberOfBytesInTheLine * 2] + intelHexFile[intelHexFileIndex + 10 + tempNumberOfBytesInTheLine * 2], 16);
            record.SetChecksum(checksumTemp);
            byte[] trimmedData = new byte[tempNumberOfBytesInTheLine];
            tempHex.SetChecksum(checksumTemp);

            // ReadFileHex also adds this record to myListOfHexLines, so both lists hold the same
            // object.
            if (record.GetExtendedOffeset()[0] != 0 || record.GetExtendedOffeset()[1] != 0)
            {
                for (int b = 0; b < record.GetDimentsion()[0]; b++)
                {
                    trimmedData[b] = record.GetData()[b];
                }
                record.SetData(trimmedData);
                myListOfEEdata.Add(record);
            }
            Console.WriteLine();
            // A bad checksum throws before ReadFileHex adds the record, so the parameter name
            // carries the count of data records already accepted, which is the 0-based index of
            // the failing one.
            if (!IsCheckSumCorrect(tempHex))
                throw new ArgumentException("Dati non corretti", string.Empty + myListOfHexLines.Count.ToString());

        }
    }
}
