using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using CANcutter;
using Xunit;

namespace SyraVik.Workshop.Tests.CanCutter
{
    /// <summary>
    /// CANCutter's (001) record reader and settings; no WPF type is touched.
    /// </summary>
    public class CanCutterTests
    {
        private static readonly DateTime Start = new DateTime(2020, 5, 1, 10, 0, 0);

        /// <summary>
        /// 004's modBoot.CalculateCRC8, bit by bit: polynomial 0x31 over arr(offset..end).
        /// </summary>
        private static byte Crc8Of004(byte[] arr, byte crc, int offset)
        {
            for (var offs = offset; offs < arr.Length; offs++)
            {
                crc ^= arr[offs];
                for (var i = 0; i < 8; i++)
                    crc = (crc & 0x80) != 0 ? (byte)((crc << 1) ^ 0x31) : (byte)(crc << 1);
            }
            return crc;
        }

        /// <summary>
        /// A 16-byte gateway record as 004 lays it out: CRC, port in byte 2, milliseconds in bits
        /// 18-27, DLC nibble in byte 3, ID word, 8 data bytes.
        /// </summary>
        private static byte[] Record(int port, int ms, int dlc, uint id, params byte[] data)
        {
            var rec = new byte[16];
            BitConverter.GetBytes((uint)(port << 16 | ms << 18 | dlc << 28)).CopyTo(rec, 0);
            BitConverter.GetBytes(id).CopyTo(rec, 4);
            data.CopyTo(rec, 8);
            rec[0] = Crc8Of004(rec, 0, 1);
            return rec;
        }

        private static string Asc(params byte[][] records)
        {
            var file = new clsCANFile();
            file.Init(Start);
            return file.ByteToStr(records.SelectMany(r => r).ToArray());
        }

        [Fact]
        public void Crc8TableEqualsTheBitwiseCrcOf004()
        {
            var check = Encoding.ASCII.GetBytes("123456789");
            Assert.Equal(0xA2, clsCANFile.CalculateCRC8_TAB(ref check, 0, 0, 9));
            var arr = new byte[64];
            new Random(7).NextBytes(arr);
            for (var start = 0; start < 48; start++)
                Assert.Equal(Crc8Of004(arr.Skip(start).Take(15).ToArray(), 0x5A, 0),
                    clsCANFile.CalculateCRC8_TAB(ref arr, 0x5A, start, 15));
        }

        [Fact]
        public void DataFrameGivesAnAscLineAndBadCrcIsCounted()
        {
            var bad = Record(0, 300, 2, 0x123, 1, 2);
            bad[0] ^= 1;
            var file = new clsCANFile();
            file.Init(Start);
            var asc = file.ByteToStr(Record(1, 250, 8, 0x40336F9A, 1, 2, 3, 4, 5, 6, 7, 8).Concat(bad).ToArray());

            Assert.Equal("   0.250000 2  336F9Ax         Rx   d 8 01 02 03 04 05 06 07 08" + Environment.NewLine, asc);
            Assert.Equal(new long[] { 1, 1 }, file.CRC8_counter);
        }

        [Fact]
        public void TimeRecordAndMillisecondWrapSetTheFrameTimes()
        {
            var unix = (uint)(Start.AddSeconds(5) - new DateTime(1970, 1, 1)).TotalSeconds;
            var asc = Asc(Record(0, 0, 14, unix), Record(0, 900, 1, 0x7FF, 0xAA), Record(0, 100, 0, 0x10));

            Assert.Equal("   5.900000 1  7FF             Rx   d 1 AA" + Environment.NewLine +
                         "   6.100000 1  10              Rx   d 0" + Environment.NewLine, asc);
        }

        private static void InTempFolder(Action test)
        {
            var folder = Path.Combine(Path.GetTempPath(), "cancutter" + Guid.NewGuid().ToString("N"));
            var current = Environment.CurrentDirectory;
            Directory.CreateDirectory(folder);
            Environment.CurrentDirectory = folder;
            try { test(); }
            finally
            {
                Environment.CurrentDirectory = current;
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void SettingsFileIsCreatedAndReloaded() => InTempFolder(() =>
        {
            new clsSettings().CreateSettingsFile();
            var cuts = XDocument.Load("CCSettings.xml").Element("Table").Elements("Element_CAN").Select(e => (bool)e.Element("Cut"));
            Assert.Equal(Enumerable.Repeat(true, 8), cuts);

            var settings = new clsSettings();
            settings.LoadSettings();
            Assert.Equal(24474u, settings.IDTimeMess >> 3);
            settings.enable_cut = true;
            settings.IDTimeMess = 100;
            settings.Cut[2] = false;
            settings.CreateSettingsFile();

            var reloaded = new clsSettings();
            reloaded.LoadSettings();
            Assert.True(reloaded.enable_cut);
            Assert.Equal(100u, reloaded.IDTimeMess);
            Assert.Equal(new[] { true, true, false, true, true, true, true, true }, reloaded.Cut);
        });

        [Fact]
        public void MissingElementKeepsItsDefault() => InTempFolder(() =>
        {
            File.WriteAllText("CCSettings.xml",
                "<Table><enable_cut>true</enable_cut><Element_CAN><Cut>false</Cut></Element_CAN><Element_CAN /></Table>");
            var settings = new clsSettings();
            settings.LoadSettings();

            Assert.True(settings.enable_cut);
            Assert.Equal(24474u << 3, settings.IDTimeMess);
            Assert.False(settings.Cut[0]);
            Assert.True(settings.Cut[1]);
        });
    }
}
