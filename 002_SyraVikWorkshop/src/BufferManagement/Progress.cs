/*
 * Carries a progress value and announces updates through events. Value notifies ValueChanged,
 * Change reports a full min, max and value triple, and Reset only signals listeners.
 */
using System;

namespace SyraVik.Workshop.BufferManagement
{
    public class Progress
    {
        private object _syncRoot;

        public int Value
        {
            get
            {
                lock(_syncRoot)
                {
                    return _value;
                }
            }
            set
            {
                lock(_syncRoot)
                {
                    _value = value;
                }
                // Raised after the lock is released and even when the value is unchanged, so the
                // handlers don't run while this setter holds the lock.
                ValueChanged?.Invoke(_value);
            }
        }

        public event Action<int> ValueChanged;
        public event Action<int, int, int> ProgressChanged;
        public event Action Resetted;

        private int _minValue, _maxValue, _value;

        public Progress() { _syncRoot = new object(); }

        public void Change(int min, int max, int value)
        {
            _minValue = min;
            _maxValue = max;
            _value = value;
            // The handlers run synchronously, so Change returns after subscribers
            // see the values.
            ProgressChanged?.Invoke(_minValue, _maxValue, _value);
        }

        /// <summary>
        /// Leaves the stored values untouched.
        /// </summary>
        public void Reset() { Resetted?.Invoke(); }
    }
}
