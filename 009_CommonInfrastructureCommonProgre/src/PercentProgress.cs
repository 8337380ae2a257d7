using System;

namespace CommonInfrastructure.Common.Progresses
{
    /// <summary>
    /// Reports progress as a percentage of the range, where one percent is one hundredth of the
    /// range width and the percentage is measured from MinValue.
    /// </summary>
    public class PercentProgress : Progress
    {
        #region Properties

        /// <summary>
        ///     Current percentage of the progresses.
        /// </summary>
        public double CurrentPercent => (double) (Math.Abs(Value - MinValue)/_percent);


        /// <summary>
        ///     Constant represent maximum value of progresses, which is one hundred.
        /// </summary>
        public const int MaxPercentValue = 100;

        /// <summary>
        ///     Constant represent minimum value of progresses, this is zero.
        /// </summary>
        public const int MinPercentValue = 0;

        #endregion


        #region Fields

        /// <summary>
        ///     Represent the accuracy factor of percents.
        /// </summary>
        private int _accuracy;

        /// <summary>
        ///     Represent percent of progresses value.
        /// </summary>
        private decimal _percent;

        #endregion


        #region Constructors

        /// <summary>
        ///     Construct a new <see cref="PercentProgress" /> with default <see cref="MinPercentValue" />, <see cref="MaxPercentValue" /> and the current value to
        ///     <see cref="MinPercentValue" /> and accuracy to zero.
        /// </summary>
        public PercentProgress()
            : this(MinPercentValue, MaxPercentValue, MinPercentValue, 0)
        {
        }

        /// <summary>
        ///     Construct a new <see cref="PercentProgress" /> with a given range and set the current value to <paramref name="minValue" />. This constructor set accuracy to
        ///     zero.
        /// </summary>
        /// <param name="minValue">Represent minimum value of progresses.</param>
        /// <param name="maxValue">Represent maximum value of progresses.</param>
        public PercentProgress(decimal minValue, decimal maxValue)
            : this(minValue, maxValue, minValue, 0)
        {
        }


        /// <summary>
        ///     Construct a new <see cref="PercentProgress" /> with a given range and current value of progresses. This constructor set <see cref="_accuracy" /> to
        ///     zero.
        /// </summary>
        /// <param name="minValue">Represent minimum value of progresses.</param>
        /// <param name="maxValue">Represent maximum value of progresses.</param>
        /// <param name="value">Represent the current value of progresses.</param>
        public PercentProgress(decimal minValue, decimal maxValue, decimal value)
            : this(minValue, maxValue, value, 0)
        {
        }

        /// <summary>
        ///     Construct a new <see cref="PercentProgress" /> with a given range and value accuracy and set the current value to <paramref name="minValue" />
        /// </summary>
        /// <param name="minValue">Represent minimum value of progresses.</param>
        /// <param name="maxValue">Represent maximum value of progresses.</param>
        /// <param name="accuracy">Represent the accuracy factor of percents.</param>
        public PercentProgress(decimal minValue, decimal maxValue, int accuracy)
            : this(minValue, maxValue, minValue, accuracy)
        {
        }

        /// <summary>
        ///     Construct a new <see cref="PercentProgress" /> with a given range of progresses, current value and value accuracy.
        /// </summary>
        /// <param name="minValue">Represent minimum value of progresses.</param>
        /// <param name="maxValue">Represent maximum value of progresses.</param>
        /// <param name="value">Represent the current value of progresses.</param>
        /// <param name="accuracy">Represent the accuracy factor of percents.</param>
        public PercentProgress(decimal minValue, decimal maxValue, decimal value, int accuracy)
            : base(minValue, maxValue, value)
        {
            // One percent of the range width. With a range of 0 to 200 this is 2, so a value of 50
            // reads as 25 percent. An equal min and max gives 0, and CurrentPercent would then
            // divide a decimal by zero and throw.
            _percent = Math.Abs(maxValue - minValue)/MaxPercentValue;

            // Stored only; no shown member reads it, so it does not round CurrentPercent.
            _accuracy = accuracy;
        }

        #endregion

        #region Methods

        /// <inheritdoc />
        public override void ChangeValue(decimal newValue)
        {
            // The value is not clamped, so a value outside the range gives a percent below 0 or
            // above 100. Math.Abs makes values under MinValue read as positive percents.
            Value = newValue;

            // Subscribers are notified only after Value is updated, so they read the new value.
            OnValueChange();
        }

        /// <inheritdoc />
        public override void Set(decimal minValue, decimal maxValue, decimal value)
        {
            // This override does not call the base Set, so it raises ProgressSet itself through
            // OnSet.
            MinValue = minValue;
            MaxValue = maxValue;
            Value = value;

            // The percent unit must be recomputed whenever the range changes, before subscribers
            // are notified, or CurrentPercent keeps scaling by the old range.
            _percent = Math.Abs(maxValue - minValue)/MaxPercentValue;

            OnSet();
        }

        /// <inheritdoc />
        public override void Reset()
        {
            // Reset restores the 0 to 100 range, so the percent unit follows it.
            _percent = Math.Abs(MaxPercentValue - MinPercentValue)/MaxPercentValue;

            base.Reset();
        }

        #endregion
    }
}
