/*
 * Subclasses of the Windows Forms Binding that show an unsigned integer from the data source as
 * fixed-width uppercase hex text in a control, and turn edited text back into a number. OnFormat
 * runs on the way to the control and OnParse on the way back. Each replaces cevent.Value first and
 * then calls the base method, so Format and Parse handlers on the binding receive the converted
 * value. The three classes differ only in integer width and digit count.
 */
using System;
using System.Windows.Forms;

namespace SyraVik.Workshop.Bindings
{
    public class ByteHexBinding : Binding
    {
        /// <summary>
        /// Two uppercase hex digits, so 10 shows as "0A" and 171 as "AB".
        /// </summary>
        private const string csFormat = "X2";

        public ByteHexBinding(string propertyName, object dataSource, string dataMember, bool formattingEnabled, DataSourceUpdateMode dataSourceUpdateMode) : base(propertyName, dataSource, dataMember, formattingEnabled, dataSourceUpdateMode)
        {
        }

        protected override void OnFormat(ConvertEventArgs cevent)
        {
            cevent.Value = Convert.ToByte(cevent.Value).ToString(csFormat);
            base.OnFormat(cevent);
        }

        protected override void OnParse(ConvertEventArgs cevent)
        {
            // HexNumber accepts bare hex digits with optional surrounding spaces but no "0x"
            // prefix. Empty, non-hex or too-large text such as "1FF" throws, and the value is
            // replaced by zero written as "00".
            try
            {
                cevent.Value = byte.Parse(cevent.Value.ToString(), System.Globalization.NumberStyles.HexNumber);
            }
            catch (Exception)
            {
                cevent.Value = ((byte)0).ToString(csFormat);
            }
            base.OnParse(cevent);
        }
    }

    public class UIntHexBinding : Binding
    {
        /// <summary>
        /// Eight digits: 255 shows as "000000FF".
        /// </summary>
        private const string csFormat = "X8";

        public UIntHexBinding(string propertyName, object dataSource, string dataMember, bool formattingEnabled, DataSourceUpdateMode dataSourceUpdateMode) : base(propertyName, dataSource, dataMember, formattingEnabled, dataSourceUpdateMode)
        {
        }

        protected override void OnFormat(ConvertEventArgs cevent)
        {
            // A value that Convert.ToUInt32 rejects, such as -1 or non-numeric text, shows as
            // "00000000" instead of throwing.
            try
            {
                cevent.Value = Convert.ToUInt32(cevent.Value).ToString(csFormat);
            }
            catch (Exception)
            {
                cevent.Value = ((uint)0).ToString(csFormat);
            }
            base.OnFormat(cevent);
        }

        protected override void OnParse(ConvertEventArgs cevent)
        {
            try
            {
                cevent.Value = uint.Parse(cevent.Value.ToString(), System.Globalization.NumberStyles.HexNumber);
            }
            catch (Exception)
            {
                cevent.Value = ((uint)0).ToString(csFormat);
            }
            base.OnParse(cevent);
        }
    }

    public class ULongHexBinding : Binding
    {
        /// <summary>
        /// Sixteen digits, the full width of a ulong: 1 shows as "0000000000000001".
        /// </summary>
        private const string csFormat = "X16";

        public ULongHexBinding(string propertyName, object dataSource, string dataMember, bool formattingEnabled, DataSourceUpdateMode dataSourceUpdateMode) : base(propertyName, dataSource, dataMember, formattingEnabled, dataSourceUpdateMode)
        {
        }

        protected override void OnFormat(ConvertEventArgs cevent)
        {
            try
            {
                cevent.Value = Convert.ToUInt64(cevent.Value).ToString(csFormat);
            }
            catch (Exception)
            {
                cevent.Value = ((ulong)0).ToString(csFormat);
            }
            base.OnFormat(cevent);
        }

        protected override void OnParse(ConvertEventArgs cevent)
        {
            try
            {
                cevent.Value = ulong.Parse(cevent.Value.ToString(), System.Globalization.NumberStyles.HexNumber);
            }
            catch (Exception)
            {
                cevent.Value = ((ulong)0).ToString(csFormat);
            }
            base.OnParse(cevent);
        }
    }
}
