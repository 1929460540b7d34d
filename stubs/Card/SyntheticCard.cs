// Stand-in for the recorder's memory card (the removable drive labelled "ph阻抗"), which can't be
// had here. SyntheticCard.Write puts into a folder what the recorder leaves on its card:
//   system.conf  1084 bytes: device settings at the offsets ClsData.Read_SD_system/ExplainChars
//                read (catheter index at 32, calibration fields, file and minute counts,
//                calibration time, pH channel count at 207), the catheter block that
//                dataDownloadForm.DatadisposeConfig reads (type at 256, pH and impedance channel
//                counts at 272/273, pH ring positions from 291, ring count at 295 and ring
//                positions from 296, version bytes at 322/323 marked by 0x11 at 325);
//   0001.dat ... one file per started hour, one record per second in the layout
//                dataDownloadForm.DatadisposeMPH28ZV40 parses: head, yy MM dd HH mm ss, pH and
//                impedance channel counts, temperature, battery, event code, per pH channel the
//                voltage and pH*100, then 50 impedance samples (all channels per sample), each
//                value two bytes high first. Record length 15 + 4*pH channels + 2*50*impedance
//                channels.
// pH and impedance follow the time: a slow swing with an acid reflux every 20 minutes (pH falls
// to about 3, impedance drops), and the event codes the parser maps are spread over the record.
// Command: Card.exe <folder> [minutes] [pH channels 1|2] [impedance channels 0..6]
using System;
using System.IO;
using System.Text;

namespace Card
{
    public static class SyntheticCard
    {
        public const int ImpedanceHz = 50;

        /// <summary>Event codes in the order they are placed, with their place as a fraction of the record.</summary>
        public static readonly byte[] EventCodes = { 0xFF, 0x6E, 0x6E, 0x1E, 0x32, 0x82, 0x5A, 0x46, 0x5A };
        private static readonly double[] EventPlaces = { 0, 0.1, 0.2, 0.3, 0.4, 0.5, 0.6, 0.7, 0.9 };

        public static int RecordLength(int phChannels, int impedanceChannels) => 15 + 4 * phChannels + 2 * ImpedanceHz * impedanceChannels;

        /// <summary>pH of channel ch at second t.</summary>
        public static double PH(int ch, int t)
        {
            int inReflux = t % 1200;
            double ph = 6.0 + 0.5 * Math.Sin(2 * Math.PI * t / 600.0 + ch) - 0.3 * ch;
            return inReflux >= 600 && inReflux < 660 ? 3.0 + 0.2 * ch + 0.01 * (inReflux - 600) : Math.Round(ph, 2);
        }

        /// <summary>Impedance (ohm) of channel ch at impedance sample n (50 a second).</summary>
        public static int Impedance(int ch, long n)
        {
            long t = n / ImpedanceHz;
            int inReflux = (int)(t % 1200);
            int z = 2000 + 150 * ch + (int)(300 * Math.Sin(2 * Math.PI * n / (ImpedanceHz * 90.0) + ch));
            return inReflux >= 598 && inReflux < 610 ? z / 4 : z;
        }

        /// <summary>Second of the record at which code index k is placed.</summary>
        public static int EventSecond(int k, int seconds) => (int)(EventPlaces[k] * seconds);

        public static void Write(string folder, double minutes, int phChannels, int impedanceChannels, DateTime start)
        {
            if (phChannels < 1 || phChannels > 2 || impedanceChannels < 0 || impedanceChannels > 6)
                throw new ArgumentException("pH channels 1..2, impedance channels 0..6");
            Directory.CreateDirectory(folder);
            int seconds = (int)(minutes * 60);
            int files = (seconds + 3599) / 3600;
            File.WriteAllBytes(Path.Combine(folder, "system.conf"), SystemConf(seconds, files, phChannels, impedanceChannels, start));

            int len = RecordLength(phChannels, impedanceChannels);
            for (int f = 0; f < files; f++)
            {
                int first = f * 3600, count = Math.Min(3600, seconds - first);
                var data = new byte[count * len];
                for (int r = 0; r < count; r++)
                    WriteRecord(data, r * len, first + r, seconds, phChannels, impedanceChannels, start);
                File.WriteAllBytes(Path.Combine(folder, (f + 1).ToString("0000") + ".dat"), data);
            }
        }

        private static void WriteRecord(byte[] d, int p, int t, int seconds, int nPh, int nIm, DateTime start)
        {
            DateTime now = start.AddSeconds(t);
            d[p] = 0xAA;
            d[p + 1] = (byte)(now.Year % 100); d[p + 2] = (byte)now.Month; d[p + 3] = (byte)now.Day;
            d[p + 4] = (byte)now.Hour; d[p + 5] = (byte)now.Minute; d[p + 6] = (byte)now.Second;
            d[p + 7] = (byte)nPh;
            d[p + 8] = (byte)nIm;
            Put(d, p + 9, 365 + t % 10);                 // temperature, 0.1 °C
            Put(d, p + 11, 4200 - t / 60);               // battery, mV
            for (int k = 0; k < EventCodes.Length; k++)
                if (EventSecond(k, seconds) == t) d[p + 13] = EventCodes[k];
            int q = p + 14;
            for (int ch = 0; ch < nPh; ch++, q += 4)
            {
                double ph = PH(ch, t);
                Put(d, q, (int)(2000 + (7 - ph) * 59));  // electrode voltage, mV
                Put(d, q + 2, (int)Math.Round(ph * 100));
            }
            for (int j = 0; j < ImpedanceHz; j++)
                for (int ch = 0; ch < nIm; ch++, q += 2)
                    Put(d, q, Impedance(ch, (long)t * ImpedanceHz + j));
        }

        public static byte[] SystemConf(int seconds, int files, int nPh, int nIm, DateTime start)
        {
            var b = new byte[1084];
            Encoding.ASCII.GetBytes("STANDIN-CARD").CopyTo(b, 0);            // brand, 0-11
            Encoding.ASCII.GetBytes(start.ToString("yyyyMMddHHmmss") + "01").CopyTo(b, 12); // serial, 12-27
            b[32] = (byte)((nPh == 2 ? 0 : 1) + (nIm == 0 ? 2 : 0));        // catheter index into the 8 types
            Put(b, 33, 24 * 60);                                           // sample length, minutes
            b[35] = 1; b[36] = 1; b[37] = 1;                               // temperature shown, key tone, alarm
            b[38] = 0; b[39] = 1;                                          // Chinese, calibrated on line
            b[40] = 2; Put(b, 41, 400); Put(b, 43, 700);                   // two calibration points 4.00, 7.00
            b[51] = 1;                                                     // antimony electrode not open
            int[] solutions = { 100, 400, 700, 1000 };
            b[65] = (byte)solutions.Length;
            for (int i = 0; i < solutions.Length; i++) Put(b, 66 + 2 * i, solutions[i]);
            Put(b, 192, files);
            Put(b, 194, seconds / 60);
            DateTime cal = start.AddMinutes(-30);
            b[200] = (byte)(cal.Year % 100); b[201] = (byte)cal.Month; b[202] = (byte)cal.Day;
            b[203] = (byte)cal.Hour; b[204] = (byte)cal.Minute; b[205] = (byte)cal.Second;
            b[206] = 1; b[207] = (byte)nPh; b[208] = 1; b[209] = 2;
            Encoding.ASCII.GetBytes("IT0" + nPh + (nIm > 0 ? "08" : "00")).CopyTo(b, 256);
            b[272] = (byte)nPh;
            b[273] = (byte)nIm;
            for (int i = 0; i < nPh; i++) b[291 + i] = (byte)(10 + 30 * i); // pH sensors at 5 and 20 cm (2 per cm)
            int rings = nIm > 0 ? 7 : 0;
            b[295] = (byte)rings;
            for (int i = 0; i < rings; i++) b[296 + i] = (byte)(6 + 4 * i);  // rings at 3, 5, ... 15 cm
            b[322] = 1; b[323] = 0; b[325] = 0x11;                         // version 1.0
            return b;
        }

        private static void Put(byte[] b, int p, int v) { b[p] = (byte)(v >> 8); b[p + 1] = (byte)v; }

        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.WriteLine("Card.exe <folder> [minutes=5] [pH channels=2] [impedance channels=6]");
                return 1;
            }
            double minutes = args.Length > 1 ? double.Parse(args[1], System.Globalization.CultureInfo.InvariantCulture) : 5;
            int nPh = args.Length > 2 ? int.Parse(args[2]) : 2;
            int nIm = args.Length > 3 ? int.Parse(args[3]) : 6;
            DateTime now = DateTime.Now;
            var start = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, 0).AddMinutes(-Math.Ceiling(minutes));
            Write(args[0], minutes, nPh, nIm, start);
            Console.WriteLine("card written to " + Path.GetFullPath(args[0]));
            return 0;
        }
    }
}
