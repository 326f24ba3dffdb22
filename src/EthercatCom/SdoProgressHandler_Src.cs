/// <summary>
/// Signature shared by ReportSdo_Src's event and EthercatMaster's FireSdoProgress forwarder for SDO
/// progress.
/// </summary>
delegate void SdoProgressHandler_Src(uint TotalBytes, uint BytesRemaining, bool FirstSeg, bool LastSeg);
