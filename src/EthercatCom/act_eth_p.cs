/// <summary>
/// Declares ACT_RAW_ECAT, ACT_UDP and ACT_VLAN, which take the default values 0, 1 and 2.
/// </summary>
public enum act_eth_p { ACT_RAW_ECAT,  ACT_UDP, ACT_VLAN};
