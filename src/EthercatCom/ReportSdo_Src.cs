/*
 * Relays SDO transfer progress values unchanged to every OnSdoProgress_Src subscriber, such as
 * EthercatMaster's FireSdoProgress.
 */
using EthercatCom;

class ReportSdo_Src
{
    public event SdoProgressHandler_Src OnSdoProgress_Src;
    public void FireSdoProgress_Src(uint TotalBytes, uint BytesRemaining, bool FirstSeg, bool LastSeg)
    {
        // Skips raising when no handler is attached.
        if (OnSdoProgress_Src != null)
        {
            OnSdoProgress_Src(TotalBytes, BytesRemaining, FirstSeg, LastSeg);
        }
    }
}
