using System;
using System.Linq;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;
using Xunit;
using static SyraVik.Workshop.Tests.Workshop.Bench;

namespace SyraVik.Workshop.Tests.Workshop
{
    public class RulesTests
    {
        private static readonly Project Project = new Project("Rules");

        private static BufferManagement.stLogMsgPage Message(byte[] frame) => MessageConverter.ConvertPackageToMessage(ref frame, 0);

        [Fact]
        public void ConverterReadsTheFieldsOfAFrame()
        {
            var message = Message(Frame(2, Extended | 0x1ABCDE, 1, 2, 3));

            Assert.Equal(2u, message.CAN);
            Assert.Equal(3, message.Len);
            Assert.Equal(0x1ABCDEu, message.IdNative);
            Assert.True(message.IsExtended);
            Assert.Equal(new byte[] {1, 2, 3}, Enumerable.Range(0, 3).Select(message.GetData));
        }

        [Fact]
        public void ConverterDecodesTheTimeMessageAndNothingElse()
        {
            var time = new DateTime(2021, 3, 14, 15, 9, 26);

            Assert.Equal(time.Ticks, Project.MessageConverter.ConvertPackageToBinaryDateTime(TimeFrame(time)));
            Assert.Equal(0, Project.MessageConverter.ConvertPackageToBinaryDateTime(TimeFrame(time, 17)));
            Assert.Equal(0, Project.MessageConverter.ConvertPackageToBinaryDateTime(Frame(0, 0x4000 | 252 << 5, 0x05, 0x26)));
        }

        [Fact]
        public void SendRowBecomesAGatewayFrame()
        {
            var frame = Project.MessageConverter.ConvertSendingMessageToByteArray(
                new SendMessage {Id = 0x10000010, Data = 0x0102030405060708, NumberCan = 1});

            Assert.Equal(new byte[] {0, 1, 0x80, 0x10, 0, 0, 0x50, 1, 2, 3, 4, 5, 6, 7, 8}, frame.Skip(1));
            byte crc = 0;
            foreach (var b in frame.Skip(1))
            {
                crc ^= b;
                for (var i = 0; i < 8; i++) crc = (byte) ((crc & 0x80) != 0 ? crc << 1 ^ 0x31 : crc << 1);
            }
            Assert.Equal(crc, frame[0]);
        }

        [Theory]
        [InlineData(EFilterType.Application, 0x00200000u)]
        [InlineData(EFilterType.Boot, 0x00400000u)]
        [InlineData(EFilterType.Motor, 0x00800000u)]
        [InlineData(EFilterType.Object, 0x02000000u)]
        [InlineData(EFilterType.File, 0x04000000u)]
        [InlineData(EFilterType.System, 0x00004000u)]
        [InlineData(EFilterType.System, 0x00006000u)]
        [InlineData(EFilterType.Info, 0x10000000u)]
        [InlineData(EFilterType.General, 0x00000123u)]
        public void EachFilterTypeMatchesItsLayer(EFilterType type, uint id)
        {
            Project.FilterManager.Repository.RemoveAll();
            Project.FilterManager.CreateFilter(type);
            var filter = Project.FilterManager.Repository.Get().Single();
            if (filter is GeneralFilter general)
            {
                general.EnabledAddress = true;
                general.TemplateAddress = 0x1FFFFFFF;
                general.ValueAddress = id;
            }

            Assert.True(filter.Applicable(Message(Frame(0, Extended | id, 1))));
            Assert.False(filter.Applicable(Message(Frame(0, 0x100, 1))));
        }

        [Fact]
        public void SettingsWindowEditsACopyThatKeepsWindowsAndLeavesTheSourceColumns()
        {
            var source = new Settings.ApplicationSettings();
            var copy = (Settings.ApplicationSettings) source.Clone();
            copy.LogSettings.ControlGridColumnsCustomized[0].Width = source.LogSettings.ControlGridColumnsCustomized[0].Width + 10;
            copy.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized[0].Width = source.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized[0].Width + 10;
            var windows = new Settings.Settings();
            windows.WindowSettings[0].Size = new System.Drawing.Size(123, 45);

            Assert.NotEqual(copy.LogSettings.ControlGridColumnsCustomized[0].Width, source.LogSettings.ControlGridColumnsCustomized[0].Width);
            Assert.NotEqual(copy.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized[0].Width, source.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized[0].Width);
            Assert.Equal(new System.Drawing.Size(123, 45), ((Settings.Settings) windows.Clone()).WindowSettings[0].Size);
        }
    }
}
