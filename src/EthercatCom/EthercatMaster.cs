using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Security.Permissions;
using Microsoft.Win32;
using System.Reflection;

namespace EthercatCom
/// <summary>
/// Contrôleur d'accès et de commande de l'EthercatCom par pilote Windows
/// </summary>
/// 
{
    /// <summary>
    /// Declaration order matters: OpenInterface, CloseInterface and StartSync0Generation compare
    /// statuses with &lt; and &gt;=, so UNTESTED &lt; CLOSED &lt; OPENED must hold.
    /// </summary>
    public enum Ec_DeviceStatus { UNTESTED, CLOSED, OPENED };

    public partial class EthercatMaster
    {
        // delegate declaration
        public delegate void SdoProgressHandler(uint TotalBytes, uint BytesRemaining, bool FirstSeg, bool LastSeg);

        // event declaration
        public event SdoProgressHandler OnSdoProgress;

        // functions part
        ushort DelayAfterAPRD_ms;
        ushort DelayAfterAPWR_ms;
        private Ec_DeviceStatus mDeviceStatus;
        /// <summary>
        /// Indexed directly by the byte NodeID, so 256 entries cover every possible node and no
        /// bounds check is needed.
        /// </summary>
        private byte[] mSlaveConnected;
        /// <summary>
        /// Filled by Module1.SlaveCfg through a ref to one element and then passed to StateInit and
        /// StartDC_ActCfg.
        /// </summary>
        private ushort[] mSlaveAutoIncAdr;                  // Slave auto increment address obtained at each powerring
        private ReportSdo_Src mReportSdo;
        // ReportSdoProgress
        private bool mReportSdoProgress;

        private string mCurDllDir;
        private string mCurRegistryDir;

        private byte mConnectType;
        private byte mFrameType;
        private byte mAddressType;

        // Accès à la dll du driver
        public EthercatMaster()
        {
            this.mDeviceStatus = Ec_DeviceStatus.UNTESTED;
            DelayAfterAPRD_ms = 0;
            DelayAfterAPWR_ms = 0;
            this.mCurDllDir = "";                      // Error default
            this.mCurRegistryDir = "";                 // Error default
            this.mSlaveConnected = new byte[256];      // true: this slave adress has been configured
            this.mSlaveAutoIncAdr = new ushort[256];
            mReportSdo = new ReportSdo_Src();
            // The source object raises progress through this handler, which forwards to
            // OnSdoProgress only when ReportSdoProgress is set.
            this.mReportSdo.OnSdoProgress_Src += new SdoProgressHandler_Src(FireSdoProgress);

            // Slave configuration state is reset on every construction of a master.
            Module1.InitSlaveCfg();
        }

        // unction name  : GetRegistryDir
        // Description    : Register the driver directory stored in the registry
        // Return type    : int <0=Error  >0 OK
        private int GetRegistryDir()
        {
            try
            {
                // Récupèration du répertoire du driver stocké dans le BdR par l'installeur .msi
                RegistryKey rkey = null;
                string StrPathInRegistry = "";
                string StrCurDir = "";
                string StrCurFile = "";
                // A missing key or value makes rkey or GetValue return null, and the resulting
                // exception is caught below and reported as -1.
                rkey = Registry.Users.OpenSubKey(".Default\\Software\\DriveServer\\Infos");
                using (rkey)
                {
                    StrCurDir = rkey.GetValue("DriveServerPath").ToString();
                    StrCurFile = rkey.GetValue("DriveServerName").ToString();
                }

                // Drops the last four characters, for example "C:\App\Srv.exe" becomes
                // "C:\App\Srv"; a value shorter than four throws and lands in the catch.
                StrPathInRegistry = StrCurDir.Remove(StrCurDir.Length - 4, 4);

                // Negative length of the file name plus its separator, for example "Srv" gives -4.
                int len = (StrCurFile.Length + 1) * (-1);
                // Strips "\Srv" so "C:\App\Srv" leaves "C:\App"; this only works when the path
                // ends with the DriveServerName value.
                StrPathInRegistry = StrPathInRegistry.Remove(StrPathInRegistry.Length + len, StrCurFile.Length + 1);

                this.mCurRegistryDir = StrPathInRegistry;

                return 1;
            }
            catch (Exception E)
            {
                this.mCurRegistryDir = "";                 // Error default
                return -1;
            }
        }

        // unction name  : GetDllDir
        // Description    : Register the actual dll directory 
        // Return type    : int <0=Error  >0 OK
        private int GetDllDir()
        {
            try
            {
                string strDLLPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
                this.mCurDllDir = System.IO.Path.GetDirectoryName(strDLLPath);
                return 1;
            }
            catch (Exception E)
            {
                this.mCurDllDir = "";                      // Error default
                return -1;
            }
        }

        public Ec_DeviceStatus GetDeviceStatus { get { return this.mDeviceStatus; } }

        public bool ReportSdoProgress { set { this.mReportSdoProgress = value; } }

        // function name  : GetInterfacesName
        // Description    : Get ASCII names of the interfaces
        // Return type    :  int  >=0:OK  <0:Error
        //
        // Argument       : List<String> ListStr  ( Ref )  (list of the interfaces names)
        public int GetInterfacesName(ref List<String> ListStr )
        {
            int result=0;

            try
            {
                result = Module1.GetNICNames(ref ListStr);
            }
            catch(Exception E)
            {
                mDeviceStatus = Ec_DeviceStatus.UNTESTED;
                return -2;
            }

            if (result < 0)
            {
                mDeviceStatus = Ec_DeviceStatus.UNTESTED;
                return result;
            }

            // Both directories are looked up but only both failing is fatal; either one alone is
            // enough to go on.
            int dllDirResult = GetDllDir();
            int registryDirResult = GetRegistryDir();
            if (dllDirResult < 1  &&  registryDirResult < 1)
            {
                mDeviceStatus = Ec_DeviceStatus.UNTESTED;
                return -5;
            }

            try
            {
                // Chargement du ficher de configuration des esclaves  ( By Hand )
                result = GetSlaveCfg();
                if (result < 1)
                {
                    mDeviceStatus = Ec_DeviceStatus.UNTESTED;
                    return result;
                }

                mDeviceStatus = Ec_DeviceStatus.CLOSED;
            }
            catch(Exception E)
            {
                mDeviceStatus = Ec_DeviceStatus.UNTESTED;
                return -4;
            }

            return result;
        }

        // function name  : OpenInterface
        // Description    :  Open an interface and set-up the register structure
        // Return type    : int  >=0:OK  <0:Error
        //
        // Argument       : byte InterfaceNb ( In ) ( 0 to GetInterfaceName()-1 )
        // Argument       : string Options ( In ) 
        public int OpenInterface(byte InterfaceNb, string Options)
        {
            if (Options == null) return -200;

            // GetInterfacesName must have succeeded first, since only it moves the status out of
            // UNTESTED.
            if (mDeviceStatus == Ec_DeviceStatus.UNTESTED)
                return -10;									   

            // An interface that is already open is closed before reopening; if the close fails,
            // nothing else is changed.
            if (mDeviceStatus >= Ec_DeviceStatus.OPENED )
            {
                if (CloseInterface() < 0) 
                    return -15;
            }

            // Set before parsing so that a malformed option string leaves the device CLOSED rather
            // than OPENED.
            mDeviceStatus = Ec_DeviceStatus.CLOSED;

            // Accepts only single digits separated by semicolons, for example "0;4" or "0;4;1", so
            // Byte.Parse below cannot overflow.
            Regex LongOptions = new Regex("^([0-9]{1})([;]{1})([0-9]{1})([;]{1})([0-9]{1})$");
            Regex ShortOptions = new Regex("^([0-9]{1})([;]{1})([0-9]{1})$");
            if (!LongOptions.IsMatch(Options) && !ShortOptions.IsMatch(Options))
                return -20;

            try
            {
                /*
                Options Char * 
                . Eth_p_All
                  ---> StrOptions="0;0" or StrOptions="0;0;0"
                
                . Eth_p_All
                  ---> StrOptions="0;1" or StrOptions="0;1;0"
                
                . Eth_p_All
                  ---> StrOptions="0;2" or StrOptions="0;2;0"
                
                . Eth_p_All
                  ---> StrOptions="0;3" or StrOptions="0;3;0"
                
                . Eth_p_Ethercat
                  ---> StrOptions="0;4" or StrOptions="0;4;0"

                . eth_p_UDP
                  ---> StrOptions="0;5"

                ===========================

                . Eth_p_Ethercat ----> MAC Scanning + Vlan_sendFromGM + unicast
                  ---> StrOptions="0;4;1"

                . Eth_p_Ethercat ----> MAC Scanning + No_Vlan_At_all + unicast
                  ---> StrOptions="0;4;2"

                . Eth_p_Ethercat ----> Multicast propagation + No_Vlan_At_all + unicast
                  ---> StrOptions="0;4;3"
                  */

                char[] splitter = { ';' };
                String[] StrOptions = Options.Split(splitter);

                mConnectType = Byte.Parse(StrOptions[0]);
                mFrameType = Byte.Parse(StrOptions[1]);
                if (StrOptions.Length > 2)
                  mAddressType = Byte.Parse(StrOptions[2]);
                else
                  mAddressType = 0;
            }
            catch (Exception E)
            {
                return -20;
            }

            int result = Module1.OpenNIC(InterfaceNb);
            // OPENED is set only when both OpenNIC and init_NIC return a positive value; otherwise
            // their code is returned and the status stays CLOSED.
            if (result > 0)
            {
                result = init_NIC();
                if (result > 0)
                {
                     mDeviceStatus = Ec_DeviceStatus.OPENED;
                }
            }

            return result;
        }

        // Fonction name : CloseInterface
        // Commande la fermeture du driver
        public int CloseInterface()
        {
            if (mDeviceStatus == Ec_DeviceStatus.UNTESTED) return -10;           // Error default

            int result=Module1.CloseNIC();
            // Set to CLOSED whatever CloseNIC returns.
            mDeviceStatus = Ec_DeviceStatus.CLOSED;
            return result;
        }

        // Function name  : StartSync0Generation
        // Description    : Activate the DC with SYNC0 event generation
        // Return type    :  int  >=0:Sync0 OK  <0:Error
        //
        // Argument       : byte NodeID (In) (Node Adress 1...n)
        // Argument       : ushort Period_us ( timer period in us )
        public int StartSync0Generation(byte NodeID, ushort Period_us)
        {
            if (this.mDeviceStatus < Ec_DeviceStatus.OPENED)
                return -100;

            int result;
            ushort slave_adr = NodeID;

            // Configuration is skipped only when it is not forced, the node has a nonzero
            // mSlaveConnected flag and its stored auto-increment address still matches.
            bool slaveAdressMatch = Module1.forceConfig != 1  &&  this.mSlaveConnected[NodeID] != 0
                && Module1.IsSlaveAdressMatch(mAddressType, slave_adr, this.mSlaveAutoIncAdr[NodeID]) >= 1;

            if (!slaveAdressMatch)
            {
                // first time or still not configured
                result = Module1.SlaveCfg(mAddressType, slave_adr, ref this.mSlaveAutoIncAdr[NodeID]);
                if (result < 1) return result;          // Error Code returned by the system
            }

            // StateInit always runs, even when configuration was skipped above.
            result = Module1.StateInit(this.mSlaveAutoIncAdr[NodeID]);
            if (result < 1) 
                return result;          // Error Code returned by the system

            // The same test is run again after StateInit, so a slave whose address changed during
            // the state change is configured again before DC starts.
            if (Module1.forceConfig == 1 || this.mSlaveConnected[NodeID] == 0 || Module1.IsSlaveAdressMatch(mAddressType, slave_adr, this.mSlaveAutoIncAdr[NodeID]) < 1 )
            {
                // otherwise we have to Slavecfg
                result = Module1.SlaveCfg(mAddressType, slave_adr, ref this.mSlaveAutoIncAdr[NodeID]);
                if (result < 1)
                    return result;          // Error Code returned by the system
            }

            return Module1.StartDC_ActCfg(this.mSlaveAutoIncAdr[NodeID], Period_us);
        }

        // function name  : EcCmdsDelay
        // Description    :  Init the delay for APRD and APWR transactions in ms.
        // Return type    :  void
        //
        // Argument       : ushort AfterAPRD_ms (In) (delay after APRD in ms)
        // Argument       : ushort AfterAPWR_ms (In) (delay after APWR in ms)
        public void EcCmdsDelay(ushort AfterAPRD_ms, ushort AfterAPWR_ms)
        {
            DelayAfterAPRD_ms = AfterAPRD_ms;
            DelayAfterAPWR_ms = AfterAPWR_ms;
        }


        public int Set_Vlan_cfg(ushort VLAN_Identifier_12, byte Canonical_Format_Indicator_1, byte Priority_Code_Point_3)
        {
            return Module1.vlan_cfg(VLAN_Identifier_12, Canonical_Format_Indicator_1, Priority_Code_Point_3);
        }


        /****************** Private private private private private private private **********************/

        // Fonction name : FireSdoProgress
        // Cette fonction est appelée au cours d'un transfert SDO pour indiquer
        // l'avancement aux abonnés de OnSdoProgress
        private void FireSdoProgress(uint TotalBytes, uint BytesRemaining, bool FirstSeg, bool LastSeg)
        {
            if (mReportSdoProgress == true)
            {
                if (OnSdoProgress != null)
                {
                    OnSdoProgress(TotalBytes, BytesRemaining, FirstSeg, LastSeg);
                }
            }
        }
    }
}
