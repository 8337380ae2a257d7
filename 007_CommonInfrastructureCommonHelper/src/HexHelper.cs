/*
 * Checks whether a character is a hex digit and reads a byte's hex digits as a decimal number.
 */
using System;

namespace CommonInfrastructure.Common.Helpers
{
    public static class HexHelper
    {
        public static bool IsHex(char value)
        {
            value = char.ToLower(value);
            return char.IsDigit(value) || (value >= 'a' && value <= 'f');
        }

        /// <summary>
        /// Вычисление десятичного числа из HEX-формата
        /// </summary>
        public static byte ToDecimal(byte value)
        {
            // Each upper nibble adds 16 but should add 10, so subtracting 6 per upper-digit value
            // gives, for example, 0x25 (37) minus 12 equals 25.
            return (byte)(value - (value / 0x10 > 0 ? value / 0x10 : 0) * 6);
        }
    }
}
