namespace CommonInfrastructure.Common.Helpers
{
    public static class CollectionHelper
    {
        /// <summary>
        /// Смещение значений в массиве (имитация сдвига массива)
        /// </summary>
        /// <param name="array">Массив</param>
        /// <param name="start">Индекс стартового элемента</param>
        /// <param name="count">Количество смещений вправо в массиве</param>
        public static void Shift<T>(T[] array, int start, int count)
        {
            // Runs from the end toward start, so a positive count moves each element right before
            // anything overwrites its new slot. The last element is never picked as a source.
            for (int i = array.Length - 2; i >= start; i--)
            {
                //Значение выходит за границы массива
                if (i + count >= array.Length ||
                    i + count < 0)
                    continue;

                Swap(array, i, i + count);
            }

            // Clears the vacated slots from start. start must be a valid index even when nothing moved.
            array[start] = default;
            for (int i = start + 1; i < start + count && i < array.Length; i++)
                array[i] = default;
        }

        public static void Swap<T>(T[] array, int index1, int index2)
        {
            T temp = array[index1];
            array[index1] = array[index2];
            array[index2] = temp;
        }
    }
}
