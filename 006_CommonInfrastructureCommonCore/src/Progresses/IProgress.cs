using System;

namespace CommonInfrastructure.Common.Core.Progresses
{
    public interface IProgress
    {
        decimal Value { get; }

        event Action ValueChanged;
        event Action ProgressSet;
        event Action ProgressReset;

        void Reset();
        void Set(decimal minValue, decimal maxValue, decimal value);
        void ChangeValue(decimal newValue);
    }
}
