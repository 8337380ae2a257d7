using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

using SyraVik.Workshop.Repositories;

namespace SyraVik.Workshop.Managers
{
    /// <summary>   Менеджер лога</summary>
    public class LogManager : IDisposable
    {
        private List<int> _cache;

        /// <summary>
        /// Exclusive end of the index window held in the cache after a GetPosition load.
        /// </summary>
        private int _endCacheIndex;

        private int _startCacheIndex;

        private Projects.Project _project;

        private string _path;

        /// <summary>   Количество отображаемых индексов в оперативной памяти. </summary>
        public int CountIndexDisplay => (int)(Repository.Stream.Length >> 2);

        public LogRepository Repository { get; private set; }

        public event Action Saved;

        public LogManager(Projects.Project project)
        {
            _project = project;
            _cache = new List<int>(4096);
        }

        /// <summary>   Сохранить позиции лога</summary>
        public void Save()
        {
            // Создать репозиторий
            if (Repository == null)
                Create();

            // сохранить лог
            Repository.AddRange(_cache.ToArray());

            // очистить кэш
            _cache.Clear();

            Saved?.Invoke();
        }

        /// <summary>   Установить позицию. </summary>
        /// <param name="position"> Позиция. </param>
        public void SetPosition(int position)
        {
            // Если индекс лога дошел до размера кэша,
            // сохранить кэш в файл лога
            if (_cache.Capacity == _cache.Count)
                Save();

            _cache.Add(position);
        }

        /// <summary>   Установить позицию. </summary>
        /// <param name="positions"> Позиции. </param>
        public void SetPosition(IEnumerable<int> positions)
        {
            // Copied so that whole chunks can be removed as they are added.
            var list = positions.ToList();

            // Если индекс лога дошел до размера кэша,
            // сохранить кэш в файл лога
            if (_cache.Capacity <= _cache.Count + positions.Count())
                Save();

            // проверить количество входных
            // 4096 единовременно
            while (list.Count > 0)
            {
                _cache.AddRange(list.GetRange(0, list.Count > 4096 ? 4096 : list.Count));
                list.RemoveRange(0, list.Count > 4096 ? 4096 : list.Count);

                Save();
            }
        }

        /// <summary>   Получает позицию в логе по индексу строки. </summary>
        /// <param name="itemIndex">    Индекс строки лога. </param>
        /// <returns>   Позиция в файле. </returns>
        public int GetPosition(int itemIndex)
        {
            // если данные индексы хранятся в кэше, то возвращаем
            if (itemIndex < _endCacheIndex && itemIndex >= _startCacheIndex && _cache.Count != 0)
                return _cache[itemIndex - _startCacheIndex];

            // в противном случае очищаем
            _cache.Clear();

            // The window holds 4096 entries, centred on itemIndex where possible.
            var count = 4096;

            // и загружаем индексы из репозитория 
            // в зависимости от того, где находится itemIndex -
            // в начале, середине или в конце
            if (CountIndexDisplay > 4096)
            {
                // определить первый индекс, где требуется itemIndex
                // центральный элемент
                _startCacheIndex = itemIndex - 2048;

                // если индекс ранен 2048, то в таком случае первый индекс нужно определить 0
                if (itemIndex < 2048)
                    _startCacheIndex = 0;

                // если индекс найден в последних 2048 индексах, то первый индекс
                // определить так, чтобы кэш заканчивался последним индексом
                if (CountIndexDisplay - 2048 < itemIndex)
                    _startCacheIndex = CountIndexDisplay - 4096;

                // определить индекс, последнего индекса в кэше
                _endCacheIndex = _startCacheIndex + 4096;
            }
            else
            {
                _startCacheIndex = 0;
                _endCacheIndex = CountIndexDisplay;
                count = CountIndexDisplay;
            }

            // загрузить из хранилища данные
            _cache.AddRange(Repository.GetRange(_startCacheIndex, count));

            return _cache[itemIndex - _startCacheIndex];
        }

        /// <summary>   Удалить лог. </summary>
        public void Dispose()
        {
            _cache?.Clear();
            Repository?.Dispose();
            Repository = null;

            // Deletes the temporary index file; _path is null until Create has run.
            if (File.Exists(_path))
                File.Delete(_path);
        }

        /// <summary>   Создать лог для сохранения позиций. </summary>
        private void Create()
        {
            // The tick count keeps the file name unique per run. The file is relative to the
            // current directory.
            _path = $"{DateTime.Now.Ticks}_log.log";
            Repository = new LogRepository(new FileStream(_path, FileMode.Create));
        }
    }
}
