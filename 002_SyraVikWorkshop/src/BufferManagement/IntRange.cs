/*
 * Inclusive integer range: Count adds one, so 3..5 counts 5 - 3 + 1 = 3 values.
 */
using CommonInfrastructure.Common.Core.Units;

namespace SyraVik.Workshop.BufferManagement
{
    public class IntRange : Range<int>
    {
        public int Count => base.End - base.Start + 1;

        public IntRange(int start, int end) : base(start, end) { }
    }
}
