using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace EthercatCom
{
    public partial class EthercatMaster
    {
        // Slave configuration file, "key=value" lines, '#' starts a comment
        private const string SlaveCfgFileName = "EthercatSlaves.cfg";
        private const int SlaveCfgVersion = 1;

        private ushort mMbxOutAdr;                          // slave write mailbox (requests)
        private ushort mMbxInAdr;                           // slave read mailbox (answers)

        // Function name  : GetSlaveCfg
        // Description    : Load the slave configuration file from the dll directory, else from the server directory
        // Return type    : int  >0:OK  -3:file missing or unreadable  -10:incompatible file
        private int GetSlaveCfg()
        {
            string CfgFile = null;
            foreach (string Dir in new string[] { this.mCurDllDir, this.mCurRegistryDir })
            {
                if (Dir != "" && File.Exists(Path.Combine(Dir, SlaveCfgFileName)))
                {
                    CfgFile = Path.Combine(Dir, SlaveCfgFileName);
                    break;
                }
            }
            if (CfgFile == null) return -3;

            Dictionary<string, string> Values = new Dictionary<string, string>();
            try
            {
                foreach (string Line in File.ReadAllLines(CfgFile))
                {
                    int Equal = Line.IndexOf('=');
                    if (Line.TrimStart().StartsWith("#") || Equal < 0) continue;
                    Values[Line.Substring(0, Equal).Trim()] = Line.Substring(Equal + 1).Trim();
                }
            }
            catch (Exception E)
            {
                return -3;
            }

            int Version;
            if (!Values.ContainsKey("Version") || !int.TryParse(Values["Version"], out Version) || Version != SlaveCfgVersion)
                return -10;
            try
            {
                this.mMbxOutAdr = Convert.ToUInt16(Values["MbxOut"], 16);
                this.mMbxInAdr = Convert.ToUInt16(Values["MbxIn"], 16);
            }
            catch (Exception E)
            {
                return -10;
            }
            return 1;
        }

        // Function name  : init_NIC
        // Description    : Set the connection, frame and addressing types on the open interface
        // Return type    : int  >0:OK  <0:Error
        private int init_NIC()
        {
            act_eth_p EthProtocol;
            if (mFrameType == 0)
                EthProtocol = act_eth_p.ACT_RAW_ECAT;       // "Basic EtherCAT"
            else if (mFrameType == 1)
                EthProtocol = act_eth_p.ACT_UDP;            // "UDP EtherCAT"
            else
                return -21;

            return Module1.nic_cfg(mConnectType, (int)EthProtocol, mAddressType);
        }

        // Function name  : DetectConnectedSlave
        // Description    : Look for the interface a drive is connected to
        // Return type    : int  1:found (AdapterIndex set)  -4:no drive  <0:Error
        //
        // Argument       : byte AdapterIndex ( Ref ) (index of the interface, as in GetInterfacesName)
        // Argument       : string Options ( In ) (same as OpenInterface)
        public int DetectConnectedSlave(ref byte AdapterIndex, string Options)
        {
            List<String> ListStr = new List<String>();
            int result = GetInterfacesName(ref ListStr);
            if (result < 1) return result;

            for (int Nic = 0; Nic < ListStr.Count; Nic++)
            {
                result = OpenInterface((byte)Nic, Options);
                if (result == -20 || result == -200) return result;     // options are wrong for every interface
                if (result > 0)
                {
                    int NbSlaves = Module1.CountSlaves();
                    CloseInterface();
                    if (NbSlaves > 0)
                    {
                        AdapterIndex = (byte)Nic;
                        return 1;
                    }
                }
            }
            return -4;
        }

        // Function name  : SDOr
        // Description    : SDO upload (expedited or segmented) of an object of the drive NodeID
        // Return type    : int  >0:OK  -500:SDO abort (AbortCode)  <0:Error (ErrorAdditionalInfo)
        //
        // Argument       : ushort NbBytes ( In ) (not used: the drive gives the size)
        // Argument       : byte[] Data ( Ref ) (resized to the bytes received)
        // Argument       : byte TimeOut_s ( In ) (time allowed for each answer)
        public int SDOr(byte NodeID, ushort Index, byte SubIndex, ushort NbBytes, ref byte[] Data, out uint AbortCode, byte TimeOut_s, out uint ErrorAdditionalInfo)
        {
            AbortCode = 0;
            ErrorAdditionalInfo = 0;
            int result = SdoSlaveCfg(NodeID);
            if (result < 1) return result;

            byte[] Request = new byte[8];
            byte[] Answer = new byte[8];
            Request[0] = 0x40;                              // initiate upload
            Request[1] = (byte)Index;
            Request[2] = (byte)(Index >> 8);
            Request[3] = SubIndex;
            result = SdoTransfer(NodeID, Request, Answer, 0xE0, 0x40, TimeOut_s, ref AbortCode, ref ErrorAdditionalInfo);
            if (result < 1) return result;

            if ((Answer[0] & 0x02) != 0)
            {
                // expedited: 4 bytes, less the unused count of bits 2-3 when the size is given
                int Size = (Answer[0] & 0x01) != 0 ? 4 - ((Answer[0] >> 2) & 3) : 4;
                Data = new byte[Size];
                Array.Copy(Answer, 4, Data, 0, Size);
                return 1;
            }

            // segmented: total size in bytes 4-7 when given, else 0
            uint Total = (Answer[0] & 0x01) != 0 ? BitConverter.ToUInt32(Answer, 4) : 0;
            List<byte> Received = new List<byte>();
            byte Toggle = 0;
            bool First = true, Last;
            do
            {
                Array.Clear(Request, 0, 8);
                Request[0] = (byte)(0x60 | (Toggle << 4));  // upload segment request
                result = SdoTransfer(NodeID, Request, Answer, 0xF0, (byte)(Toggle << 4), TimeOut_s, ref AbortCode, ref ErrorAdditionalInfo);
                if (result < 1) return result;

                int Size = 7 - ((Answer[0] >> 1) & 7);
                for (int i = 1; i <= Size; i++) Received.Add(Answer[i]);
                Last = (Answer[0] & 0x01) != 0;
                mReportSdo.FireSdoProgress_Src(Total, Total > Received.Count ? Total - (uint)Received.Count : 0, First, Last);
                First = false;
                Toggle ^= 1;
            } while (!Last);

            Data = Received.ToArray();
            return 1;
        }

        // Function name  : SDOw
        // Description    : SDO download (expedited up to 4 bytes, else segmented) to an object of the drive NodeID
        // Return type    : int  >0:OK  -500:SDO abort (AbortCode)  <0:Error (ErrorAdditionalInfo)
        //
        // Argument       : uint NbBytes ( In ) (bytes of Data to write)
        // Argument       : byte TimeOut_s ( In ) (time allowed for each answer)
        public int SDOw(byte NodeID, ushort Index, byte SubIndex, uint NbBytes, byte[] Data, out uint AbortCode, byte TimeOut_s, out uint ErrorAdditionalInfo)
        {
            AbortCode = 0;
            ErrorAdditionalInfo = 0;
            int result = SdoSlaveCfg(NodeID);
            if (result < 1) return result;

            byte[] Request = new byte[8];
            byte[] Answer = new byte[8];
            Request[1] = (byte)Index;
            Request[2] = (byte)(Index >> 8);
            Request[3] = SubIndex;
            if (NbBytes <= 4)
            {
                Request[0] = (byte)(0x23 | ((4 - NbBytes) << 2));   // expedited, size given
                Array.Copy(Data, 0, Request, 4, NbBytes);
                return SdoTransfer(NodeID, Request, Answer, 0xFF, 0x60, TimeOut_s, ref AbortCode, ref ErrorAdditionalInfo);
            }

            Request[0] = 0x21;                              // segmented, size in bytes 4-7
            BitConverter.GetBytes(NbBytes).CopyTo(Request, 4);
            result = SdoTransfer(NodeID, Request, Answer, 0xFF, 0x60, TimeOut_s, ref AbortCode, ref ErrorAdditionalInfo);
            if (result < 1) return result;

            uint Sent = 0;
            byte Toggle = 0;
            while (Sent < NbBytes)
            {
                uint Size = Math.Min(7, NbBytes - Sent);
                bool Last = Sent + Size == NbBytes;
                Array.Clear(Request, 0, 8);
                Request[0] = (byte)((Toggle << 4) | ((int)(7 - Size) << 1) | (Last ? 1 : 0));
                Array.Copy(Data, Sent, Request, 1, Size);
                result = SdoTransfer(NodeID, Request, Answer, 0xFF, (byte)(0x20 | (Toggle << 4)), TimeOut_s, ref AbortCode, ref ErrorAdditionalInfo);
                if (result < 1) return result;

                mReportSdo.FireSdoProgress_Src(NbBytes, NbBytes - Sent - Size, Sent == 0, Last);
                Sent += Size;
                Toggle ^= 1;
            }
            return 1;
        }

        // Configure the slave NodeID before its first SDO, or again when its address no longer matches (as StartSync0Generation)
        private int SdoSlaveCfg(byte NodeID)
        {
            if (this.mDeviceStatus < Ec_DeviceStatus.OPENED)
                return -100;

            ushort slave_adr = NodeID;
            if (Module1.forceConfig != 1 && this.mSlaveConnected[NodeID] != 0
                && Module1.IsSlaveAdressMatch(mAddressType, slave_adr, this.mSlaveAutoIncAdr[NodeID]) >= 1)
                return 1;

            this.mSlaveConnected[NodeID] = 0;
            int result = Module1.SlaveCfg(mAddressType, slave_adr, ref this.mSlaveAutoIncAdr[NodeID]);
            if (result >= 1)
                this.mSlaveConnected[NodeID] = 1;
            return result;
        }

        // One SDO request/answer through the CoE mailbox: the request is written to the write mailbox (APWR),
        // the read mailbox is read (APRD) until the answer comes or TimeOut_s has passed.
        // Return type    : int  1:answer with (Answer[0] & Mask) == Expected  -500:abort  -300..-303:Error
        private int SdoTransfer(byte NodeID, byte[] Request, byte[] Answer, byte Mask, byte Expected, byte TimeOut_s, ref uint AbortCode, ref uint ErrorAdditionalInfo)
        {
            ushort AutoIncAdr = this.mSlaveAutoIncAdr[NodeID];
            byte[] Mbx = new byte[16];
            Mbx[0] = 10;                                    // length: CoE header + SDO frame
            Mbx[5] = 3;                                     // mailbox type CoE
            Mbx[7] = 2 << 4;                                // CoE service: SDO request
            Array.Copy(Request, 0, Mbx, 8, 8);

            int Wkc = Module1.APWR(AutoIncAdr, mMbxOutAdr, Mbx);
            if (DelayAfterAPWR_ms > 0) Thread.Sleep(DelayAfterAPWR_ms);
            if (Wkc < 1)
            {
                ErrorAdditionalInfo = (uint)Wkc;
                return -300;
            }

            DateTime End = DateTime.Now.AddSeconds(TimeOut_s);
            do
            {
                Wkc = Module1.APRD(AutoIncAdr, mMbxInAdr, Mbx);
                if (DelayAfterAPRD_ms > 0) Thread.Sleep(DelayAfterAPRD_ms);
                if (Wkc < 0)
                {
                    ErrorAdditionalInfo = (uint)Wkc;
                    return -301;
                }
            } while (Wkc == 0 && DateTime.Now < End);
            if (Wkc == 0) return -302;                      // no answer in time

            if ((Mbx[5] & 0x0F) != 3 || (Mbx[7] >> 4) != 3)
            {
                ErrorAdditionalInfo = BitConverter.ToUInt32(Mbx, 4);
                return -303;                                // not a CoE SDO answer
            }
            Array.Copy(Mbx, 8, Answer, 0, 8);

            if (Answer[0] == 0x80)
            {
                AbortCode = BitConverter.ToUInt32(Answer, 4);
                return -500;
            }
            if ((Answer[0] & Mask) != Expected)
            {
                ErrorAdditionalInfo = Answer[0];
                return -303;                                // unexpected command or toggle
            }
            return 1;
        }
    }
}
