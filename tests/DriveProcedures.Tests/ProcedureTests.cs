using Xunit;

namespace DriveProcedures.Tests
{
    // Expected values are worked by hand from the formulas and comments of Procedure.cs.
    public class ProcedureTests
    {
        private readonly Procedure P = new Procedure();

        private ushort[] Proc3411(bool Filter, ushort Voltage, ushort Inductance, ushort Bandwidth, uint MaxCurrent)
        {
            ushort KpQ = 0, KiQ = 0, KpD = 0, KiD = 0, CurrentFilter = 9;
            P.Proc_3411_0(Filter, Voltage, Inductance, Bandwidth, MaxCurrent, ref KpQ, ref KiQ, ref KpD, ref KiD, ref CurrentFilter);
            return new[] { KpQ, KiQ, KpD, KiD, CurrentFilter };
        }

        [Fact]
        public void Proc3411CurrentLoopGains()
        {
            // 400 V: KP = 5*10*878/100 = 439, KI = 831.5 rounded to even = 832; no filter leaves CurrentFilter.
            Assert.Equal(new ushort[] { 439, 832, 439, 832, 9 }, Proc3411(false, 400, 50, 1, 10000));
            // Other voltages scale by 1.80627: KP = 50*1585.9/100 = 792.95, KI = 50*3003.8/100 = 1501.9.
            Assert.Equal(new ushort[] { 793, 1502, 793, 1502, 9 }, Proc3411(false, 230, 50, 0, 10000));
            // KP 2195 > 2000: factor 2000/2195 brings KP to 2000 and KI 4157.5 by its square to 3451.6.
            Assert.Equal(new ushort[] { 2000, 3452, 2000, 3452, 9 }, Proc3411(false, 400, 250, 1, 10000));
            // Filter with a bandwidth: 878/2 and 1663/3 give 219.5 -> 220 and 277.2 -> 277, filter 1300; without one, 0.
            Assert.Equal(new ushort[] { 220, 277, 220, 277, 1300 }, Proc3411(true, 400, 50, 1, 10000));
            Assert.Equal(new ushort[] { 439, 832, 439, 832, 0 }, Proc3411(true, 400, 50, 0, 10000));
        }

        [Fact]
        public void Proc3412CurrentLimits()
        {
            uint Rated = 7; ushort Max = 8;
            // Stall 1200 capped to rated 1000; peak 1500 within max: 1500*1000/1000.
            P.Proc_3412_0(1200, 1500, 1000, 2000, ref Rated, ref Max);
            Assert.Equal((1000u, (ushort)1500), (Rated, Max));
            // Peak 3000 capped to max 2000: 2000*1000/500.
            P.Proc_3412_0(500, 3000, 1000, 2000, ref Rated, ref Max);
            Assert.Equal((500u, (ushort)4000), (Rated, Max));
            // A motor current of 0 keeps the caller's values.
            P.Proc_3412_0(0, 3000, 1000, 2000, ref Rated, ref Max);
            Assert.Equal((500u, (ushort)4000), (Rated, Max));
        }

        private ushort[] Proc3426(ushort Type, bool HesOnly, sbyte Mode, ushort Bandwidth, ushort FilterType, ushort SpeedSelect, ushort PositionLoop)
        {
            ushort Kpp = 0, Kdp = 0, Kav = 0, Kbv = 0, Kpv = 0, Kiv = 0, Kcv = 0, Kdv = 0, Fci1 = 0, Fci2 = 0, Fci3 = 0, SpeedFilter = 0, Kjv = 0, Kivf = 0, Kdvf = 0, ErrFilt = 0;
            P.Proc_3426_0(Type, HesOnly, false, Mode, 10000, 100, 50, 0, ref Bandwidth, ref FilterType, ref SpeedSelect, ref PositionLoop,
                ref Kpp, ref Kdp, ref Kav, ref Kbv, ref Kpv, ref Kiv, ref Kcv, ref Kdv, ref Fci1, ref Fci2, ref Fci3, ref SpeedFilter, ref Kjv, ref Kivf, ref Kdvf, ref ErrFilt);
            return new[] { Bandwidth, FilterType, SpeedSelect, Kpp, Kdp, Kav, Kbv, Kpv, Kiv, Kcv, Fci1, Fci2, Fci3, SpeedFilter, Kjv, ErrFilt };
        }

        [Fact]
        public void Proc3426AutotuningGains()
        {
            // Inertia 50, current 10000, kt 100: 0.5 + 13434880*50/10000/100 = 672; rank 1+1*3 = 4 scales by 1.3 to 873 (<= 8192, Kjv 16).
            // HES only presets bandwidth 1, filter 1, speed select 3 (speed filter 2, REDUC_2 61166); speed tables at rank 4:
            // Kpv 873*3274>>12 = 697 -> *61166>>16 = 650; Kiv 873*102>>8 = 347 -> 323 -> 301; filters 100, 100, 200.
            Assert.Equal(new ushort[] { 1, 1, 3, 0, 0, 0, 0, 650, 301, 0, 100, 100, 200, 2, 16, 0 }, Proc3426(1, true, 0, 0, 0, 3, 0));
            // Calculation (type 0), low speed mode 1, no position loop: COEF_POS_AT rank 4, speed select 2 (filter 1, REDUC_2 63624):
            // Kpv 873*2338>>12 = 498 -> 483; Kiv 873*36>>8 = 122 -> 118 -> 114; Kpp 373 -> 362; Kav 873; Kdp 0xFFFF.
            Assert.Equal(new ushort[] { 1, 1, 2, 362, 65535, 873, 0, 483, 114, 0, 100, 100, 200, 1, 16, 0 }, Proc3426(0, false, 1, 1, 1, 2, 0));
            // HES only in low speed mode 1 needs the position loop: rank 4 of COEF_POS_AT_2 for every gain, speed filter 2 (61166):
            // Kpv 498 -> 464; Kiv 122 -> 113 -> 105; Kpp 746 -> 696; error filter 50.
            Assert.Equal(new ushort[] { 1, 1, 3, 696, 0, 0, 0, 464, 105, 0, 100, 100, 200, 2, 16, 50 }, Proc3426(1, true, 1, 0, 0, 3, 0));
        }
    }
}
