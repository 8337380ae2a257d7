/*
 * Reverses strings, either character by character or by fixed-length segments, and throws on empty
 * input.
 */
using System;

namespace CommonInfrastructure.Common.Helpers
{
    public static class StringHelper
    {
        public static string Revers(string @string)
        {
            if (@string.Length == 0)
                throw new InvalidOperationException("Строка не содержит символов, переворот строки недопустим");

            string result = "";
            for (int i = @string.Length - 1; i >= 0; i--)
                result += @string[i].ToString();

            return result;
        }

        public static string ReversBySegments(this string @string, int count)
        {
            if (@string.Length == 0)
                throw new InvalidOperationException("Строка не содержит символов, переворот строки недопустим");
            if (@string.Length < count)
                throw new InvalidOperationException("Длина сегмента превышает длину строки");

            string result = "";
            // Segments are taken from the end, each keeping its inner order, so "abcde" with count
            // 2 gives "de", "bc", then the short "a", making "debca".
            for (int i = @string.Length - 1; i >= 0; i -= count)
            {
                for (int j = Math.Max(i - count + 1, 0); j <= i; j++)
                    result += @string[j].ToString();
            }

            return result;
        }
    }
}
