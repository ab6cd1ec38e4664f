/*
 * Scans a text log line by line using substring matches. Search reports whether any line names a
 * panel, a group and a given input together, and ListGroup copies a panel's lines for one group
 * into Group.log. ListStatus gathers distinct status records, decodes each record's ballast number
 * and fault bits, and writes only the faulty ones to Status.log. Every method opens a new reader
 * into the shared m_File and closes it on its normal return, so one instance should not run two
 * calls at once.
 */
using System;
using System.IO;
using System.Collections;

namespace Controllers
{
    class FindSwitch
    {
        StreamReader m_File;

        public bool Search(string FileName, Int16 nPanelID, byte nInput)
        {
            m_File = new StreamReader(FileName);
            string sLine;
            // Zero padding turns panel 7 into PANEL:007 and input 3 into IN:03.
            string sPanelID = "PANEL:" + nPanelID.ToString("000");
            string sInput = "IN:" + nInput.ToString("00");
            while (!m_File.EndOfStream)
            {
                sLine = m_File.ReadLine();
                // The three texts may sit anywhere in the line, in any order, and the first
                // matching line ends the scan with true.
                if (sLine.IndexOf(sPanelID) > -1)
                {
                    if (sLine.IndexOf("GROUP:") > -1)
                    {
                        if (sLine.IndexOf(sInput) > -1)
                        {
                            m_File.Close();
                            return (true);
                        }
                    }
                }
            }
            m_File.Close();
            return false;
        }

        public bool ListGroup(string FileName, Int16 nPanelID, byte nGroup, string LoopID)
        {
            m_File = new StreamReader(FileName);
            string sLine;
            byte nGroup2;
            // The output file is relative to the working directory and is overwritten on each
            // call.
            StreamWriter wFile = new StreamWriter("Group.log");
            string sPanelID = "PANEL:" + nPanelID.ToString("000");
            string sGroup = "GROUP:" + nGroup.ToString("000");
            string sGroup2;
            // A group above 64 also matches its number less 64, but only on lines that contain
            // LoopID. For example, group 70 also accepts GROUP:006. For group 10 both texts are
            // equal, so the second branch never adds a line.
            if (nGroup > 64)
            {
                nGroup2 = (byte)(nGroup - 64);
            }
            else
            {
                nGroup2 = nGroup;
            }
            sGroup2 = "GROUP:" + nGroup2.ToString("000");
            while (!m_File.EndOfStream)
            {
                sLine = m_File.ReadLine();
                if (sLine.IndexOf(sPanelID) > -1)
                {
                    if (sLine.IndexOf(sGroup) > -1)
                    {
                        wFile.WriteLine(sLine);
                    }
                    else if ((sLine.IndexOf(sGroup2) > -1) && (sLine.IndexOf(LoopID) > -1))
                    {
                        wFile.WriteLine(sLine);
                    }
                }
            }
            m_File.Close();
            wFile.Close();
            return false;
        }

        public bool ListStatus(string FileName)
        {
            string sLine;
            ArrayList alStatus = new ArrayList();
            string sBallast;
            byte nBallast;
            int nStatus;
            string sLoop;
            string sFaults;
            bool bExists = false;
            m_File = new StreamReader(FileName);
            StreamWriter wFile = new StreamWriter("Status.log");
            while (!m_File.EndOfStream)
            {
                sLine = m_File.ReadLine();
                if (sLine.IndexOf("STATUS:") > -1)
                {
                    // The key is everything from column 29 onward, so such lines must be at least
                    // that long. Exact duplicates are dropped by a linear search.
                    sBallast = sLine.Substring(29);
                    bExists = false;
                    foreach (string sFound in alStatus)
                    {
                        if (sBallast == sFound)
                        {
                            bExists = true;
                            break;
                        }
                    }
                    if (!bExists)
                    {
                        alStatus.Add(sBallast);
                    }
                }
            }

            // The sort sets the order of the output lines.
            alStatus.Sort();
            foreach (string sBallastString in alStatus)
            {
                // Offsets are relative to the key, so this reads columns 47 to 49 of the original
                // line. Ballast 70 becomes loop B ballast 06, while 64 stays loop A ballast 64.
                sBallast = sBallastString.Substring(18, 3);
                nBallast = byte.Parse(sBallast);
                if (nBallast > 64)
                {
                    sLoop = "B";
                    nBallast = (byte)(nBallast - 64);
                }
                else
                {
                    sLoop = "A";
                }
                sFaults = string.Empty;
                // "01" marks a comms error. Otherwise two hex digits form a mask where bit 0 is
                // ballast failure and bit 1 is lamp failure, so "03" reports both and "00" writes
                // nothing.
                if (sBallastString.Substring(29, 2) == "01")
                {
                    sFaults = "Comms error";
                }
                else
                {
                    nStatus = int.Parse(sBallastString.Substring(31, 2), System.Globalization.NumberStyles.HexNumber);
                    if ((nStatus & 1) == 1)
                    {
                        sFaults = "Ballast failure";
                    }
                    if ((nStatus & 2) == 2)
                    {
                        if (sFaults.Length > 0)
                        {
                            sFaults = sFaults + ", Lamp failure";
                        }
                        else
                        {
                            sFaults = "Lamp failure";
                        }
                    }
                }
                if (sFaults.Length > 0)
                {
                    // There is no space between the first ten key characters and "Loop:".
                    wFile.WriteLine(sBallastString.Substring(0, 10) + "Loop:" + sLoop + " Ballast:" + nBallast.ToString("00") + " Status: " + sFaults);
                }
            }
            m_File.Close();
            wFile.Close();

            return false;
        }
    }
}
