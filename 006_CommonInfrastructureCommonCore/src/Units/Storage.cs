/*
 * Fixed-size buffer that fills its array in order and wipes it to start over once full; being a
 * struct, copies share the array but keep separate indexes.
 */
using System;

namespace CommonInfrastructure.Common.Core.Units
{
    public struct Storage<T>
    {
        private T[] _array;
        private int _lastIndex;

        public T[] Array { get => _array; }
        public int LastIndex { get => _lastIndex; }

        public Storage(int count)
        {
            _array = new T[count];
            _lastIndex = 0;
        }

        public void Set(T item)
        {
            // With count 3, a fourth Set clears all slots, stores the item at index 0 and leaves
            // LastIndex at 1.
            if (_lastIndex == _array.Length) Reset();

            _array[_lastIndex] = item;
            _lastIndex++;
        }

        public void Reset()
        {
            System.Array.Clear(_array, 0, _array.Length);

            _lastIndex = 0;
        }
    }
}
