using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using EthercatCom;
using Microsoft.Win32;
using Xunit;

// EthercatMaster as 004 EthercatManagement calls it, over the driver stand-in and the simulated drive.
// Run with MONO_REGISTRY_PATH set to a temp folder, MONO_IOMAP=all and a display (xvfb-run -a).
public class EthercatMasterTests : IDisposable
{
    readonly EthercatMaster Master = new EthercatMaster();
    readonly List<string> Progress = new List<string>();

    public EthercatMasterTests()
    {
        string DataDir = Path.Combine(Path.GetTempPath(), "EthercatCom.Tests");
        Directory.CreateDirectory(DataDir);
        using (RegistryKey Key = Registry.LocalMachine.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\Shell Folders"))
            Key.SetValue("Common AppData", DataDir);
        Master.ReportSdoProgress = true;
        Master.OnSdoProgress += (Total, Remaining, First, Last) => Progress.Add(Total + "/" + Remaining + (First ? " first" : "") + (Last ? " last" : ""));
    }

    public void Dispose()
    {
        Master.CloseInterface();
    }

    /// <summary>
    /// Lists the interfaces before opening index 0.
    /// </summary>
    void Open()
    {
        List<string> Names = new List<string>();
        Assert.True(Master.GetInterfacesName(ref Names) >= 1);
        Assert.True(Master.OpenInterface(0, "0;0;0") >= 1);
    }

    [Fact]
    public void ListsInterfacesAndOpensOne()
    {
        List<string> Names = new List<string>();
        Assert.True(Master.GetInterfacesName(ref Names) >= 1);
        Assert.Single(Names);
        Assert.True(Master.OpenInterface(0, "0;1;1") >= 1);
        Assert.Equal(Ec_DeviceStatus.OPENED, Master.GetDeviceStatus);
    }

    [Fact]
    public void WritesAndReadsExpedited()
    {
        Open();
        uint Abort, Info;
        Assert.True(Master.SDOw(1, 0x5F40, 0, 3, Encoding.ASCII.GetBytes("123"), out Abort, 1, out Info) > 0);
        byte[] Data = new byte[0];
        Assert.True(Master.SDOr(1, 0x5F42, 1, 0, ref Data, out Abort, 1, out Info) > 0);
        Assert.Equal(new byte[] { 123, 0, 0, 0 }, Data);
        // Expedited transfers of 4 bytes or fewer fire no progress event, so the list stays empty.
        Assert.Empty(Progress);
    }

    [Fact]
    public void WritesAndReadsSegmentedWithProgress()
    {
        Open();
        uint Abort, Info;
        Assert.True(Master.SDOw(1, 0x5F40, 0, 10, Encoding.ASCII.GetBytes("0x12345678"), out Abort, 1, out Info) > 0);
        byte[] Data = new byte[0];
        Assert.True(Master.SDOr(1, 0x5F40, 0, 0, ref Data, out Abort, 1, out Info) > 0);
        Assert.Equal("0x12345678", Encoding.ASCII.GetString(Data));
        // 10 bytes go as segments of 7 then 3. Writing gives remaining 10-0-7 = 3 with first, then
        // 10-7-3 = 0 with last. Reading, with size 10 given, gives 10-7 = 3, then 0.
        Assert.Equal(new[] { "10/3 first", "10/0 last", "10/3 first", "10/0 last" }, Progress);
        Assert.True(Master.SDOr(1, 0x5F42, 1, 0, ref Data, out Abort, 1, out Info) > 0);
        Assert.Equal(0x12345678u, BitConverter.ToUInt32(Data, 0));
    }

    [Fact]
    public void AbortGivesMinus500AndItsCode_OtherFailuresAnotherCode()
    {
        Open();
        uint Abort, Info;
        byte[] Data = new byte[0];
        // The drive's abort code comes back in AbortCode from bytes 4-7 of the answer.
        Assert.Equal(-500, Master.SDOr(1, 0x1000, 0, 0, ref Data, out Abort, 1, out Info));
        Assert.Equal(0x06020000u, Abort);

        // Node 2 matches no slave: the only slave answers to address 1, so configuration fails
        // before any mailbox transfer.
        int Result = Master.SDOr(2, 0x1000, 0, 0, ref Data, out Abort, 1, out Info);
        Assert.True(Result < 0 && Result != -500);
        Master.CloseInterface();
        // With the interface closed, SDOw fails before sending anything.
        Assert.True(Master.SDOw(1, 0x5F40, 0, 3, Encoding.ASCII.GetBytes("123"), out Abort, 1, out Info) < 0);
    }

    [Fact]
    public void MalformedOptionsGiveMinus20()
    {
        List<string> Names = new List<string>();
        Master.GetInterfacesName(ref Names);
        Assert.Equal(-20, Master.OpenInterface(0, "0;4;"));
    }

    [Fact]
    public void DetectionFindsTheDrive()
    {
        // Starting at 99 shows that detection really wrote the index.
        byte Adapter = 99;
        Assert.Equal(1, Master.DetectConnectedSlave(ref Adapter, "0;0;0"));
        Assert.Equal(0, Adapter);
    }
}
