namespace CommonInfrastructure.Common.Core.Units
{
    /// <summary>
    /// A range from Start to End; what the bounds mean (open or closed) is for the user to say.
    /// </summary>
    public class Range<T>
    {
        public T Start { get; }
        public T End { get; }

        public Range(T start, T end)
        {
            Start = start;
            End = end;
        }
    }
}
