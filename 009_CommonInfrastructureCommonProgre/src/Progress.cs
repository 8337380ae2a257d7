/*
 * Keeps a decimal minimum, maximum and current value and raises an event after each kind of
 * update. Subclasses supply ChangeValue and raise ValueChanged through OnValueChange, while Set
 * and Reset raise ProgressSet and ProgressReset themselves. Only derived classes can write the
 * range and the value.
 */
using System;
using CommonInfrastructure.Common.Core.Progresses;

namespace CommonInfrastructure.Common.Progresses
{
    public abstract class Progress : IProgress
    {
        #region Properties

        public decimal Value { get; protected set; }

        protected decimal MaxValue { get; set; }

        protected decimal MinValue { get; set; }

        #endregion


        #region Events

        public event Action ValueChanged;

        public event Action ProgressSet;

        public event Action ProgressReset;

        #endregion

        #region Constructor

        /// <summary>
        ///     Construct a new <see cref="Progress" /> and set minimum value and maximum value to the given
        ///     value.
        /// </summary>
        /// <param name="minValue">The minimum value of the <see cref="Progress" />.</param>
        /// <param name="maxValue">The maximum value of the <see cref="Progress" />.</param>
        protected Progress(decimal minValue, decimal maxValue)
        {
            MinValue = minValue;
            MaxValue = maxValue;
            // The three-argument constructor overwrites this start value. No range check is made,
            // so a value outside the minimum and maximum is kept as given.
            Value = minValue;
        }

        protected Progress(decimal minValue, decimal maxValue, decimal value) : this(minValue, maxValue)
        {
            Value = value;
        }

        #endregion

        #region Methods

        public virtual void Reset()
        {
            // Reset restores the fixed 0 to 100 range, whatever range the constructor or Set gave.
            MaxValue = 100;
            MinValue = 0;
            Value = 0;

            ProgressReset?.Invoke();
        }

        public virtual void Set(decimal minValue, decimal maxValue, decimal value)
        {
            MaxValue = maxValue;
            MinValue = minValue;
            Value = value;

            // Raised only after all three properties are assigned, so handlers read the new state.
            ProgressSet?.Invoke();
        }

        /// <summary>
        /// Implementations must call OnValueChange, or ValueChanged never fires.
        /// </summary>
        public abstract void ChangeValue(decimal newValue);

        protected void OnValueChange()
        {
            ValueChanged?.Invoke();
        }

        protected void OnSet()
        {
            ProgressSet?.Invoke();
        }

        protected void OnReset()
        {
            ProgressReset?.Invoke();
        }

        #endregion
    }
}
