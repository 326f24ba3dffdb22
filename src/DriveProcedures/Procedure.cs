/*
 * Derives servo-drive tuning values from motor and drive ratings, using three independent methods
 * that return their results only through ref parameters. Proc_3426_0 turns inertia, torque
 * constant and current into a scaled base value, then multiplies it by coefficients from the
 * private lookup tables to get speed- and position-loop gains and filter settings. Proc_3412_0
 * clamps the motor currents to the drive ratings. Proc_3411_0 sizes the current-loop PI gains from
 * inductance and current. The tables are only read, so the methods need no call order.
 */
using System;

#pragma warning disable 162, 219

namespace DriveProcedures
{
#region USER_BLOCK
public class Procedure {
private const ushort AT_TYPE_MAX = 5;
/// <summary>
/// Gains start from zero on every call, so any output that a branch does not assign comes back as
/// 0. Bandwidth, FilterType, SpeedMeasurementSelect and PositionLoopRequirement are inputs that can
/// also be overwritten here.
/// </summary>
public void Proc_3426_0( ushort TypeAutotuning, bool HESonly, bool Sensorless, 
 sbyte ModeOfOperation, uint DriveMaxCurrent, ushort Motor_kt, ushort Motor_Inertia,
 ushort Load_Inertia, ref ushort Bandwidth, ref ushort FilterType, 
 ref ushort SpeedMeasurementSelect, ref ushort PositionLoopRequirement,
 ref ushort Gain_Kpp, ref ushort Gain_Kdp, ref ushort Gain_Kav, ref ushort Gain_Kbv, 
 ref ushort Gain_Kpv, ref ushort Gain_Kiv, ref ushort Gain_Kcv, ref ushort Gain_Kdv, 
 ref ushort Filt_Fci1, ref ushort Filt_Fci2, ref ushort Filt_Fci3, 
 ref ushort SpeedFilter, ref ushort Gain_Kjv, ref ushort Filt_Kivf, ref ushort Filt_Kdvf, 
 ref ushort ErrLowPassFilt) {
 uint  Temp32;   ushort  Temp16b, FilterRank;
 ushort  MIN_BW_AT= 2   ;  sbyte  TYPE_LOW_SPEED  = 1;
 sbyte  TYPE_STRONG_TORQUE_SFREE= 6; sbyte  TYPE_IND_DIFF_CONTACTOR   = 7;
 sbyte  TYPE_COMB_HIGH_POS_CONTROL  = -2; sbyte  TYPE_COMB_LOW_POS_CONTROL= -3;
 sbyte  TYPE_COMB_STRONG_POS_CONTROL = -6;  sbyte  TYPE_SHORT_CONTACTOR_HIGH=  8;
 sbyte  TYPE_STRONG_TORQURE_SFREE_E= -4;
 ushort  Select1_load_inertia= 0;  ushort  REDUC_COEFF;

     Select1_load_inertia = (ushort)(Motor_Inertia+Load_Inertia);
     if (TypeAutotuning != 0)
     {
         if (HESonly == true || Sensorless == true)
         {
             Bandwidth =1;
             FilterType=1;
             SpeedMeasurementSelect=3;
             PositionLoopRequirement=0;
         }
     }
//  compute bandwith with motor torque constant   
     Temp32 = (uint)(0.5+(13434880.0f*Select1_load_inertia)/DriveMaxCurrent/Motor_kt);
     // One index into the per-rank tables. For example, Bandwidth 2 with FilterType 1 gives 5.
     FilterRank = (ushort)(Bandwidth+FilterType*3);

     if (FilterRank == 3)
         Temp32 = (uint)(Temp32 * 1.6);   // *1.6
     if (FilterRank == 4)
         Temp32 = (uint)(Temp32 * 1.3);   // *1.3
     // Keeps Temp16b in a 16-bit range by halving or quartering larger values, with Gain_Kjv
     // recording the scale. For example, 12000 gives Temp16b 6000 and Gain_Kjv 32.
     if (Temp32 <= 8192     )
     {
          Temp16b = (ushort)(Temp32);
          Gain_Kjv=16;
     }
     else    if (Temp32<=16384 )
     {
          Temp16b = (ushort)(Temp32 >> 1);
          Gain_Kjv=32;
     }
     else
     {
         Temp16b = (ushort)(Temp32 >> 2);
         Gain_Kjv=64;
     }
     Gain_Kpp=0;     Gain_Kdp = 0;      Gain_Kav = 0;       Gain_Kbv = 0;

     Gain_Kpv = 0;
     Gain_Kiv = 0;
     Gain_Kcv = 0;
     Gain_Kdv = 0;
     Filt_Kivf = 0 ;     Filt_Kdvf = 0;
     Filt_Fci1 = 0;    Filt_Fci2 = 0;     Filt_Fci3   = 0 ; ErrLowPassFilt = 0 ;
     if (TypeAutotuning != 0 && (HESonly == true || Sensorless == true))
     {
         Filt_Fci1 =   FILTRE_AT[FilterRank] ;
         // These eight ModeOfOperation values select the position-loop coefficients. Every other
         // mode uses the speed-only table.
         if (ModeOfOperation == TYPE_LOW_SPEED ||
            ModeOfOperation == TYPE_STRONG_TORQUE_SFREE ||
            ModeOfOperation == TYPE_IND_DIFF_CONTACTOR ||
            ModeOfOperation == TYPE_COMB_HIGH_POS_CONTROL ||
            ModeOfOperation == TYPE_COMB_LOW_POS_CONTROL ||
            ModeOfOperation == TYPE_COMB_STRONG_POS_CONTROL ||
            ModeOfOperation == TYPE_SHORT_CONTACTOR_HIGH ||
            ModeOfOperation == TYPE_STRONG_TORQURE_SFREE_E  )
         {
             ErrLowPassFilt = 50;
             PositionLoopRequirement=1;
             // Each table row holds four coefficients, used for Kpv, Kiv, Kcv and Kpp in that
             // order. Results are shifted right by 12 or 8 bits to undo the fixed-point scale of
             // the table.
             Gain_Kpv = (ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT_2[4*FilterRank])>>12);
             Gain_Kiv = (ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT_2[4*FilterRank+1]) >>8);
             Gain_Kpp= COEF_POS_AT_2[4*FilterRank+3];  Gain_Kdp=0;
         }
         else 
         {
             Gain_Kpv = (ushort)((uint)(Temp16b)*(uint) (COEF_SPEED_AT[3*FilterRank])>>12);
             Gain_Kiv = (ushort)((uint)(Temp16b)*(uint) (COEF_SPEED_AT[3*FilterRank+1])>>8);
         }
         // Maps SpeedMeasurementSelect to a reduction-table index: 0 and 1 give 0, 2 gives 1, 3
         // gives 2, and 4 or more is clamped to 3, the last entry.
         if (SpeedMeasurementSelect != 0)
         {
             if (SpeedMeasurementSelect > MIN_BW_AT + 1)
             {
                 SpeedFilter = (ushort)(MIN_BW_AT + 1);
             }
             else
             {
                 SpeedFilter = (ushort)(SpeedMeasurementSelect - 1);
             }
         }
         else
         {
             SpeedFilter = 0;
         }

         REDUC_COEFF= REDUC_2_AT[SpeedFilter];
         // Ranks 3 to 5 also set the second and third filters, the third at twice the first.
         if (FilterRank > 2 && FilterRank< 6)
         {
             Filt_Fci2 =  FILTRE_AT[FilterRank]   ;
             Filt_Fci3 = (ushort)(2* FILTRE_AT[FilterRank])  ;
             REDUC_COEFF= REDUC_2_AT[SpeedFilter];
         }

       // Multiplying by REDUC_COEFF and shifting right by 16 scales by REDUC_COEFF/65536. For
       // example, 1000 with a factor of 49152 becomes 750. Gain_Kiv is scaled twice, which gives
       // it the square of the factor.
       Gain_Kpv =(ushort)((uint)(Gain_Kpv) * (uint)(REDUC_COEFF) >> 16);
       Gain_Kiv =(ushort)((uint)(Gain_Kiv) * (uint)(REDUC_COEFF) >> 16);
        Gain_Kiv=(ushort)((uint)(Gain_Kiv) * (uint)(REDUC_COEFF) >> 16);
        Gain_Kpp=(ushort)((uint)(Gain_Kpp) * (uint)(REDUC_COEFF) >> 16);
        Gain_Kbv=(ushort)((uint)(Gain_Kbv) * (uint)(REDUC_COEFF) >> 16);
     }
     else
     {
          // Clamping to 8 keeps every lookup inside the nine-rank tables.
          if (FilterRank > 8) 
               FilterRank = 8;
          Filt_Fci1 = FILTRE_AT[FilterRank]   ;
          if (ModeOfOperation == TYPE_LOW_SPEED ||
            ModeOfOperation == TYPE_STRONG_TORQUE_SFREE ||
            ModeOfOperation == TYPE_IND_DIFF_CONTACTOR ||
            ModeOfOperation == TYPE_COMB_HIGH_POS_CONTROL ||
            ModeOfOperation == TYPE_COMB_LOW_POS_CONTROL ||
            ModeOfOperation == TYPE_COMB_STRONG_POS_CONTROL ||
            ModeOfOperation == TYPE_SHORT_CONTACTOR_HIGH ||
            ModeOfOperation == TYPE_STRONG_TORQURE_SFREE_E 
           )
           {
               // With no position-loop requirement, the first position table is used and Kav and
               // Kbv are set as well. Otherwise the second table is used and those two gains stay
               // zero.
               if (PositionLoopRequirement == 0)
               {
                   Gain_Kpv=(ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT[4*FilterRank])>>12);
                   Gain_Kiv=(ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT[4*FilterRank+1])>>8);
                   Gain_Kcv=(ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT[4*FilterRank+2])>>12);
                   Gain_Kpp= COEF_POS_AT[4*FilterRank+3];
                   Gain_Kav = Temp16b;
                   Gain_Kbv = Gain_Kcv;
                   Gain_Kdp =0xFFFF;
               }
               else
               {
                   Gain_Kpv=(ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT_2[4*FilterRank])>>12);
                   Gain_Kiv=(ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT_2[4*FilterRank+1])>>8);
                   Gain_Kcv=(ushort)((uint)(Temp16b)*(uint) (COEF_POS_AT_2[4*FilterRank+2])>>12);
                   Gain_Kpp= COEF_POS_AT_2[4*FilterRank+3];
                   Gain_Kav = 0;  Gain_Kbv = 0;   Gain_Kdp = 0;
               }
           }
           else 
           {
              Gain_Kpv = (ushort)((uint)(Temp16b)*(uint) (COEF_SPEED_AT[3*FilterRank])>>12);
              Gain_Kiv = (ushort)((uint)(Temp16b)*(uint) (COEF_SPEED_AT[3*FilterRank+1])>>8);
              Gain_Kcv = (ushort)((uint)(Temp16b)*(uint) (COEF_SPEED_AT[3*FilterRank+2])>>12);
           }

         if (SpeedMeasurementSelect != 0)
         {
            if (SpeedMeasurementSelect > MIN_BW_AT + 1)
            {
                SpeedFilter = (ushort)(MIN_BW_AT + 1);
            }
            else
            {
                SpeedFilter = (ushort)(SpeedMeasurementSelect - 1) ;
            }
         }
         else
         {
            SpeedFilter = 0;
         }
         REDUC_COEFF= REDUC_1_AT[SpeedFilter];
         if (FilterRank > 2 && FilterRank < 6)
         {
             Filt_Fci2 =  FILTRE_AT[FilterRank] ;
             Filt_Fci3 = (ushort)( 2*FILTRE_AT[FilterRank])  ;
             REDUC_COEFF= REDUC_2_AT[SpeedFilter];
         }

        Gain_Kpv =(ushort)((uint)(Gain_Kpv) * (uint)(REDUC_COEFF) >> 16) ;
        Gain_Kiv =(ushort)((uint)(Gain_Kiv) * (uint)(REDUC_COEFF) >> 16) ;
        Gain_Kiv =(ushort)((uint)(Gain_Kiv) * (uint)(REDUC_COEFF) >> 16) ;
        Gain_Kcv=(ushort)((uint)(Gain_Kcv) * (uint)(REDUC_COEFF) >> 16) ;
        Gain_Kpp=(ushort)((uint)(Gain_Kpp) * (uint)(REDUC_COEFF) >> 16) ;
        Gain_Kbv=(ushort)((uint)(Gain_Kbv) * (uint)(REDUC_COEFF) >> 16) ;
     }


    return;

}
/// <summary>
/// When either motor current is zero, both outputs are left unchanged.
/// </summary>
public void Proc_3412_0( uint MotorStallCurrent, uint MotorPeakCurrent, 
 uint DriveRatedCurrent, uint DriveMaxCurrent, ref uint DriveRatedCurrentLimited,
 ref ushort DriveMaxCurrentLimited   )
{
  uint Temp;
  if( (MotorStallCurrent != 0)  && (MotorPeakCurrent != 0))  
{   
    if(MotorStallCurrent > DriveRatedCurrent)
        MotorStallCurrent = DriveRatedCurrent;
    
    // The rated limit is the smaller of the stall current and the drive rating.
    DriveRatedCurrentLimited = MotorStallCurrent ;
    
    if( MotorPeakCurrent <= DriveMaxCurrent)               
        Temp  = MotorPeakCurrent ;
    else Temp  = DriveMaxCurrent;
    // Writes the peak limit as thousandths of the rated limit. For example, stall 5000 and
    // DriveRatedCurrent 4000 give a limit of 4000, and peak 12000 capped at DriveMaxCurrent 10000
    // gives 10000*1000/4000 = 2500.
    Temp *=1000;
    Temp /= DriveRatedCurrentLimited;
    DriveMaxCurrentLimited = (ushort)Temp;
}

    return;
}

/// <summary>
/// The Q and D axes always receive the same gains. CurrentFilter is written only when
/// CurrentFilterSupported is true.
/// </summary>
public void Proc_3411_0(bool CurrentFilterSupported,ushort DriveVoltage,ushort Inductance,ushort CurrentBandwidth ,
 uint DriveMaxCurrent,ref ushort KP_Q, ref ushort KI_Q, ref ushort KP_D, ref ushort KI_D,
 ref ushort CurrentFilter)
{
  double Temp_Q, Temp_D;
  double VA_V, VvqA, VvdA;
  
  // Any voltage other than 400 multiplies both base coefficients by the same constant.
  if( DriveVoltage == 400)
  {
      VvqA = 878.0;
      VvdA = 1663.0;
  }
  else
  {
      Temp_Q = 1.8062714776632303;
      VvqA = 878.0 * Temp_Q;
      VvdA = 1663.0 * Temp_Q;
  }

  // For example, Inductance 50 and DriveMaxCurrent 20000 give 5*20 = 100, so at 400 V KP is
  // 100*878/100 = 878.
  VA_V = Inductance/10.0f*DriveMaxCurrent/1000.0f;
 Temp_Q = VA_V  *VvqA / 100.0;    Temp_D = VA_V * VvdA / 100.0;
 KP_Q = KP_D = (ushort)(Math.Round( Temp_Q));
 KI_Q = KI_D = (ushort)(Math.Round ( Temp_D));
 // KP above 2000 is pulled back by the factor 2000/KP, or by 0.25 when KP is above 8000. The
 // proportional coefficient is scaled by the factor and the integral coefficient by its square.
 // For example, KP 4000 gives factor 0.5, so KP becomes about 2000 and KI a quarter of its value.
 if (KP_Q > (2500.0 * 0.8))
  { if (KP_Q > (10000.0 * 0.8)) Temp_Q = 0.25;
    else Temp_Q = 2500.0*0.8/KP_Q;   
    VvqA *= Temp_Q;  VvdA = VvdA * Temp_Q * Temp_Q;
    VA_V = Inductance/10.0f*DriveMaxCurrent/1000.0f;
    Temp_Q = VA_V  *VvqA / 100.0;    Temp_D = VA_V * VvdA / 100.0;
    KP_Q = KP_D = (ushort)(Math.Round( Temp_Q));
    KI_Q = KI_D = (ushort)(Math.Round ( Temp_D));
}
  if(CurrentFilterSupported)
    {   CurrentFilter = 0;
        if(CurrentBandwidth != 0)
        {
            VvqA = (float)(VvqA ) / 2.0f;   VvdA = (float)(VvdA ) / 3.0f;
            VA_V = Inductance/10.0f*DriveMaxCurrent/1000.0f;
            Temp_Q = VA_V  *VvqA / 100.0; Temp_D =  VA_V * VvdA / 100.0;
            KP_Q = KP_D = (ushort)(Math.Round(Temp_Q));
            KI_Q = KI_D = (ushort)(Math.Round(Temp_D));
            CurrentFilter = 1300;
        }       
    }
    return;
}

private ushort[] KDIG_FACTOR = new ushort[]{65535,61440,56064,56064};
/// <summary>
/// Nine entries, one per FilterRank from 0 to 8.
/// </summary>
private ushort[] FILTRE_AT = new ushort[]{157,318,637,50,100,200,157,318,637};
/// <summary>
/// Three coefficients per rank, used for Kpv, Kiv and Kcv.
/// </summary>
private ushort[] COEF_SPEED_AT = new ushort[]{
 9830,590,0,14418,1228,0,17869,1926,0,1931,20,0,3274,102,0,8847,412,0,4915,660,4915,
 7209,1375,7209,8934,2157,8934};
/// <summary>
/// Four coefficients per rank, used for Kpv, Kiv, Kcv and Kpp. This table serves position modes
/// without a position-loop requirement.
/// </summary>
private ushort[] COEF_POS_AT = new ushort[]{
 7021,210,0,983,10298,438,0,1409,12763,687,0,2458,1379,7,0,200,2338,36,0,373,6319,147,
 0,745,4915,400,4915,2097,7209,833,7209,2239,8934,1307,8934,5243};
private ushort[] COEF_POS_AT_2 = new ushort[]{
 7021,105,0,1966,10298,214,0,2818,12763,343,0,4916,1379,7,0,400,2338,36,0,746,6319,147,
 0,1490,9830,400,0,2097,14418,833,0,2239,17868,1307,0,5243};
/// <summary>
/// Four reduction factors out of 65536, indexed by SpeedFilter from 0 to 3.
/// </summary>
private ushort[] REDUC_1_AT = new ushort[]{65535,61166,39680,39680};
private ushort[] REDUC_2_AT = new ushort[]{65535,63624,61166,61166};
}// end CLASS
#endregion USER_BLOCK
}//namespace
