/*
 * Cuts a run of bytes or bits out of a byte array and shifts integers in either direction.
 * Subarray checks the array and then, by the unit argument, sends the call to SubarrayBits or
 * SubarrayBytes, which check their own ranges and copy into a new array. The uint Shift widens to
 * ulong, calls the ulong Shift and narrows the result back.
 */
using CommonInfrastructure.Common.Core.Enums;
using System;

namespace CommonInfrastructure.Common.Helpers
{
    public static class BitwiseHelper
    {
        public static ulong Shift(ulong value, int countBits)
        {
            // The sign of countBits picks the direction: positive shifts left, negative shifts
            // right by its absolute value, and zero returns the value unchanged.
            if (countBits == 0)
                return value;
            if (countBits > 0)
                return value << countBits;
            else
                return value >> -countBits;
        }
        /// <summary>
        /// Bits pushed above bit 31 are dropped by the narrowing cast; for example, 0x80000000
        /// shifted by 1 gives 0.
        /// </summary>
        public static uint Shift(uint value, int countBits) => (uint)Shift((ulong)value, countBits);

        internal static byte[] SubarrayBytes(byte[] array, int start, int count)
        {
            if (start > array.Length || start < 0)
                throw new ArgumentOutOfRangeException(nameof(start));
            if (count > array.Length || start + count > array.Length)
                throw new ArgumentOutOfRangeException(nameof(count));

            byte[] result = new byte[count];

            // j walks the result while i walks the source; for example, start 1 and count 2 on a
            // four-byte array copy source bytes 1 and 2 into result positions 0 and 1.
            int j = 0;
            for (int i = start; i < start + count; i++)
            {
                result[j] = array[i];
                j++;
            }

            return result;
        }

        /// <summary>
        /// Возвращает часть массива
        /// </summary>
        /// <param name="array"> Массив </param>
        /// <param name="start"> Индекс с которого начинается включение </param>
        /// <param name="count"> Количество битов </param>
        internal static byte[] SubarrayBits(byte[] array, int start, int count)
        {
            if (start > array.Length * 8 || start < 0)
                throw new ArgumentOutOfRangeException(nameof(start));
            if (start + count > array.Length * 8)
                throw new ArgumentOutOfRangeException(nameof(count));
            // For example, two bytes with start 3 and count 4 give indexArray 0 and countBytes 1,
            // so one byte is copied, shifted right by 3 and masked with 0x0F, leaving source bits
            // 3 to 6.
            int indexArray = start / 8;//Округление вниз
            int countBytes = (count + start) % 8 == 0 ? (count + start) / 8 : (count + start) / 8 + 1;//округление вверх
            byte[] result = new byte[countBytes - indexArray];
            int j = 0;
            for (int i = indexArray; i < countBytes; i++)
            {
                result[j] = array[i];
                j++;
            }

            //******************************************************
            //Обработка первого и последнего байта результирующего массива
            //start % 8 = 1
            //*** xxxxxxx -> xxxxxxx*
            //start % 8 = 0
            //xxxxxxxx -> xxxxxxxx
            result[0] = (byte)(result[0] >> (start % 8));

            //Усекаем лишнии биты с конца
            result[result.Length - 1] &= (byte)((count - (count / 8) * 8) == 0 ? 0xFF : (1 << (count - (count / 8) * 8)) - 1);
            return result;
        }

        public static byte[] Subarray(byte[] array, int start, int count, EUnitInformation unit = EUnitInformation.Byte)
        {
            if (array == null)
                throw new ArgumentNullException(nameof(array));
            if (array.Length == 0)
                throw new ArgumentException("Массив пуст", nameof(array));

            switch (unit)
            {
                case EUnitInformation.Bit:
                    return SubarrayBits(array, start, count);
                case EUnitInformation.Byte:
                    return SubarrayBytes(array, start, count);
                // Any unit other than Bit falls through to the byte copy after the switch.
                default:
                    break;
            }

            return SubarrayBytes(array, start, count);
        }
    }
}
