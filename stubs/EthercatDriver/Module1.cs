// Stands in for Module1, the native EtherCAT master driver (raw Ethernet through WinPcap) that EthercatCom.EthercatMaster calls.
using System;
using System.Collections.Generic;
using DriveSimul;

/// <summary>
/// One network adapter reaching one slave at position 0 (auto-increment address 0), whose
/// switches are set to node 1. The slave's CoE mailbox (write mailbox at MbxOut, read mailbox
/// at MbxIn) passes the 8-byte SDO frames to the simulated drive of node 1, which is open while
/// the adapter is.
/// Mailbox layout: 6-byte header (length, address, channel, type 3 = CoE), 2-byte CoE header
/// (service 2 = SDO request, 3 = SDO response in bits 12-15), then the SDO frame.
/// </summary>
public static class Module1
{
    public static int forceConfig = 0;

    const ushort SlaveAlias = 1;
    const ushort MbxOut = 0x1000;
    const ushort MbxIn = 0x1080;

    static Commands Simulateur;             // not null while the adapter is open
    static bool SlaveConfigured;            // mailbox sync managers set up by SlaveCfg
    static byte[] ReadMailbox;              // answer waiting in the read mailbox
    static ushort DcPeriod_us;
    static byte ConnectType, EthProtocol, AddressType;
    static ushort VlanId;
    static byte VlanCfi, VlanPcp;

    public static void InitSlaveCfg()
    {
        SlaveConfigured = false;
        ReadMailbox = null;
        DcPeriod_us = 0;
    }

    public static int GetNICNames(ref List<string> names)
    {
        if (names == null) names = new List<string>();
        names.Add("Simulated EtherCAT adapter (DriveSimul)");
        return names.Count;
    }

    public static int OpenNIC(byte interfaceNb)
    {
        if (interfaceNb != 0) return -1;
        if (Simulateur == null)
        {
            Commands Drive = new Commands();
            Drive.Open();
            Simulateur = Drive;
        }
        return 1;
    }

    public static int CloseNIC()
    {
        if (Simulateur == null) return 0;
        Commands Drive = Simulateur;
        Simulateur = null;
        ReadMailbox = null;
        Drive.Close();
        return 1;
    }

    /// <summary>connectType 0/1, ethProtocol an act_eth_p value (raw, UDP, VLAN), addressType 0 (switches) or 1 (position).</summary>
    public static int nic_cfg(byte connectType, int ethProtocol, byte addressType)
    {
        if (Simulateur == null) return -1;
        if (connectType > 1 || ethProtocol < 0 || ethProtocol > 2 || addressType > 1) return -2;
        ConnectType = connectType;
        EthProtocol = (byte)ethProtocol;
        AddressType = addressType;
        return 1;
    }

    /// <summary>Number of slaves answering on the open adapter (working counter of a broadcast read).</summary>
    public static int CountSlaves()
    {
        if (Simulateur == null) return -1;
        return 1;
    }

    /// <summary>1 when the slave at autoIncAdr has the address slaveAdr (switches, or position + 1), 0 when not.</summary>
    public static int IsSlaveAdressMatch(byte addressType, ushort slaveAdr, ushort autoIncAdr)
    {
        if (Simulateur == null) return -1;
        if (autoIncAdr != 0) return 0;
        if (addressType == 0) return slaveAdr == SlaveAlias ? 1 : 0;
        if (addressType == 1) return slaveAdr == 1 ? 1 : 0;
        return -2;
    }

    /// <summary>Finds the slave with the address slaveAdr, gives its auto-increment address and sets up its mailbox.</summary>
    public static int SlaveCfg(byte addressType, ushort slaveAdr, ref ushort autoIncAdr)
    {
        int result = IsSlaveAdressMatch(addressType, slaveAdr, 0);
        if (result < 0) return result;
        if (result == 0) return -3;
        autoIncAdr = 0;
        SlaveConfigured = true;
        ReadMailbox = null;
        return 1;
    }

    public static int StateInit(ushort autoIncAdr)
    {
        if (Simulateur == null) return -1;
        if (autoIncAdr != 0) return 0;
        DcPeriod_us = 0;
        ReadMailbox = null;
        return 1;
    }

    public static int StartDC_ActCfg(ushort autoIncAdr, ushort period_us)
    {
        if (Simulateur == null) return -1;
        if (autoIncAdr != 0) return 0;
        if (period_us == 0) return -2;
        DcPeriod_us = period_us;
        return 1;
    }

    public static int vlan_cfg(ushort vlanId, byte cfi, byte pcp)
    {
        if (vlanId > 4095 || cfi > 1 || pcp > 7) return -1;
        VlanId = vlanId;
        VlanCfi = cfi;
        VlanPcp = pcp;
        return 1;
    }

    /// <summary>
    /// Auto-increment physical write; returns the working counter (1 when the slave took it).
    /// A CoE SDO request written to the write mailbox is answered by the simulated drive into the
    /// read mailbox.
    /// </summary>
    public static int APWR(ushort autoIncAdr, ushort ado, byte[] data)
    {
        if (Simulateur == null) return -1;
        if (autoIncAdr != 0) return 0;
        if (ado != MbxOut) return 1;
        if (!SlaveConfigured || ReadMailbox != null || data.Length < 16) return 0;
        if ((data[5] & 0x0F) != 3 || (data[7] >> 4) != 2) return 1;

        byte[] Request = new byte[8];
        Array.Copy(data, 8, Request, 0, 8);
        byte[] Reply = new byte[8];
        Simulateur.SendMessage((uint)(0x600 + SlaveAlias), Request);
        Simulateur.ReadMessage((uint)(0x580 + SlaveAlias), ref Reply);

        byte[] Answer = new byte[16];
        Answer[0] = 10;
        Answer[5] = 3;
        Answer[7] = 3 << 4;
        Array.Copy(Reply, 0, Answer, 8, 8);
        ReadMailbox = Answer;
        return 1;
    }

    /// <summary>
    /// Auto-increment physical read into data; returns the working counter. The read mailbox gives
    /// 0 while it holds no answer, and is emptied by a read.
    /// </summary>
    public static int APRD(ushort autoIncAdr, ushort ado, byte[] data)
    {
        if (Simulateur == null) return -1;
        if (autoIncAdr != 0) return 0;
        Array.Clear(data, 0, data.Length);
        if (ado != MbxIn) return 1;
        if (ReadMailbox == null) return 0;
        Array.Copy(ReadMailbox, data, Math.Min(data.Length, ReadMailbox.Length));
        ReadMailbox = null;
        return 1;
    }
}
