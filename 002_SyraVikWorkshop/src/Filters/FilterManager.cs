using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CommonInfrastructure.IO.Xml;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    /// <summary>
    /// Класс, который управлять всей фильтрацией
    /// </summary>
    public class FilterManager
    {
        /// <summary>
        /// Ссылка на проект
        /// </summary>
        private readonly Project _project;
        /// <summary>
        /// Список прифов
        /// </summary>
        private List<Filter> _filters;

        /// <summary>
        /// Список включенных фильтров
        /// </summary>
        private List<Filter> _enabledFilters;

        /// <summary>
        /// Менеджер Xml-сериализации
        /// </summary>
        private readonly XmlManager<Filter> _xmlManager;

        /// <summary>
        /// Все фильтры
        /// </summary>
        public IEnumerable<Filter> Filters => _filters;

        /// <summary>
        /// Только активные фильтры
        /// </summary>
        public IReadOnlyList<Filter> EnabledFilters => _enabledFilters;

        /// <summary>
        /// Количество активных фильтров
        /// </summary>
        public int CountEnabledFilters => _enabledFilters.Count;

        #region Events
        /// <summary>
        /// Изменение списка активных фильтров
        /// </summary>
        public event Action EnabledFiltersChanged;
        /// <summary>
        /// Изменение типа констуктора
        /// </summary>
        public event Action SelectedFilterTypeChanged;
        /// <summary>
        /// Событие, возникающее при любой операции изменения фильтра
        /// </summary>
        public event Action Update;
        /// <summary>
        /// событие. При очистке всех фильтров
        /// </summary>
        public event Action Cleared;

        /// <summary>
        /// Событие удаления фильтра с индексом
        /// </summary>
        public event Action<int> Removed;
        #endregion

        /// <summary>
        /// Ссылка на фильтра по индексу
        /// </summary>
        /// <param name="index">Индекс фильтра</param>
        /// <returns></returns>
        public Filter this[int index] => _filters[index];

        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="project">Текущий рпоект</param>
        public FilterManager(Project project)
        {
            _project = project;
            _filters = new List<Filter>();
            _enabledFilters = new List<Filter>();
            _xmlManager = new XmlManager<Filter>();
        }

        /// <summary>
        /// Добавление фильтра заданного типа
        /// </summary>
        /// <param name="type"></param>
        public void AddFilter(EFilterType type)
        {
            // CreateFilter returns null for Base; only a concrete type keeps the subscription from
            // throwing.
            var filter = CreateFilter(type);
            filter.PropertyChanged += OnPropertyChanged;
            _filters.Add(filter);
            Update?.Invoke();
        }
        /// <summary>
        /// Метод изменения типа фильтра
        /// </summary>
        /// <param name="index">Индекс фильтра</param>
        public void ChangeTypeFilter(int index)
        {
            // The entry already reports its new Type, but its class is still the old one; this
            // swaps in an instance of the matching class that copies the shared settings.
            switch (_filters[index].Type)
            {
                    case EFilterType.Application :
                        _filters[index] = new ApplicationFilter(_filters[index]);
                        break;
                    case EFilterType.Boot :
                        _filters[index] = new BootFilter(_filters[index]);
                        break;
                    case EFilterType.File :
                        _filters[index] = new FileFilter(_filters[index]);
                        break;
                    case EFilterType.General :
                        _filters[index] = new GeneralFilter(_filters[index]);
                        break;
                    case EFilterType.Info :
                        _filters[index] = new InfoFilter(_filters[index]);
                        break;
                    case EFilterType.Motor :
                        _filters[index] = new MotorFilter(_filters[index]);
                        break;
                    case EFilterType.Object :
                        _filters[index] = new ObjectFilter(_filters[index]);
                        break;
                    case EFilterType.System :
                        _filters[index] = new SystemFilter(_filters[index]);
                        break;
            }


            // The old instance detached itself when Type changed, so only the new one has to be
            // subscribed here.
            _filters[index].PropertyChanged += OnPropertyChanged;
            SelectedFilterTypeChanged?.Invoke();
            // Enabled filters are listed by reference, so the list is rebuilt to point at the new
            // instance.
            if (_filters[index].Enabled)
            {
                GetEnabledFilters();
                EnabledFiltersChanged?.Invoke();
            }

            Update?.Invoke();

        }

        /// <summary>Метод для опускания фильтра вниз по списку</summary>
        /// <param name="index">Индекс фильтра</param>
        public void DropDownFilterAt(int index)
        {
            // Bubbles the filter to the end of the list while keeping the order of the others.
            for (var i = index; i < _filters.Count - 1; i++)
            {
                var t = _filters[i];
                _filters[i] = _filters[i + 1];
                _filters[i + 1] = t;
            }

            Update?.Invoke();
        }

        /// <summary>
        /// Метод для опускания фильтра вниз по списку
        /// </summary>
        /// <param name="index">Индекс фильтра</param>
        public void DropFilterAt(int index)
        {
            // Moves one step down; the caller must ensure index is not the last, or index + 1 is
            // out of range.
            var t = _filters[index];
            _filters[index] = _filters[index + 1];
            _filters[index+1] = t;
            Update?.Invoke();
        }

        /// <summary>
        /// Checks the class rather than Type, so it names what the filter really tests even while
        /// Type points elsewhere.
        /// </summary>
        public string GetTypeName(Filter filter)
        {
            switch (filter)
            {
                case GeneralFilter _:
                    return "Общий (Gen)";

                case ApplicationFilter _:
                    return "Приложения (App)";

                case MotorFilter _:
                    return "Привод (Motor)";

                case BootFilter _:
                    return "Загрузочный (Boot)";

                case FileFilter _:
                    return "Файловый (File)";

                case InfoFilter _:
                    return "Информационный (Info)";

                case ObjectFilter _:
                    return "Объектный (Obj)";

                case SystemFilter _:
                    return "Системный (Sys)";
                    
                default:
                    return null;
            }
        }
        /// <summary>
        /// Метод для удаления фильтра по индексу
        /// </summary>
        /// <param name="index">Индекс удаляемого фильтра</param>
        public void RemoveFilterAt(int index)
        {
            // Unsubscribes before removing so the manager no longer reacts to changes of a dropped
            // filter.
            _filters[index].PropertyChanged -= OnPropertyChanged;
            _filters.RemoveAt(index);
            Removed?.Invoke(index);
            GetEnabledFilters();
            EnabledFiltersChanged?.Invoke();
        }

        /// <summary>
        /// Метод для подъема фильтра вверх по списку
        /// </summary>
        /// <param name="index">Индекс фильтра</param>
        public void RiseFilterAt(int index)
        {
            // Moves one step up; index 0 throws, so the caller must check it.
            var t = _filters[index];
            _filters[index] = _filters[index - 1];
            _filters[index - 1] = t;
            Update?.Invoke();
        }

        /// <summary>
        /// Метод для подъема фильтра вверх по списку
        /// </summary>
        /// <param name="index">Индекс фильтра</param>
        public void RiseTopFilterAt(int index)
        {
            // Bubbles the filter to the top; index 0 only raises Update.
            for (var i = index; i > 0; i--)
            {
                var t = _filters[i];
                _filters[i] = _filters[i - 1];
                _filters[i - 1] = t;

            }
            Update?.Invoke();
        }

        /// <summary> 
        /// Метод для деактивации всех фильтров
        /// </summary>
        public void DisableAll()
        {
            // Clears the list first, so the Enabled handlers it triggers rebuild it from the
            // filters as they change.
            _enabledFilters.Clear();
            _filters.ForEach(x => x.Enabled = false);
        }

        /// <summary>
        /// Метод для активации всех фильтров
        /// </summary>
        public void EnableAll()
        {
            // Each assignment raises the Enabled handler and rebuilds the list, then the list is
            // filled directly with every filter.
            _filters.ForEach(x => x.Enabled = true);
            _enabledFilters.Clear();
            _enabledFilters.AddRange(_filters);
        }



        /// <summary>
        /// Метод для сохранения файлов фильтров
        /// </summary>
        /// <param name="path">Путь сохранения файла</param>
        /// <param name="indexFilterList">Список индексов фильтров, смогут быть сохранены выборочно (<c>null</c> - сохранить все)</param>
        public void Save(string path, List<int> indexFilterList = null)
        {
            // Selected indices are saved in the order given; a repeated index saves the filter
            // twice.
            var list = new List<Filter>();
            if (indexFilterList != null)
            {
                foreach (var index in indexFilterList)
                {
                    list.Add(this[index]);
                }
             
            }
            else list = _filters;
            _xmlManager.SaveRange(path, list);
        }


        /// <summary>
        /// Метод для загрузки фильтров 
        /// </summary>
        /// <param name="path">Путь к фильтру</param>
        /// <param name="replace">Замена/Добавление фильтров</param>
        public void Load(string path, bool replace = false)
        {
            // Loaded filters get new subscriptions; in replace mode the old ones are unsubscribed
            // so they do not keep raising events.
            var list = _xmlManager.LoadRange(path).ToList();
            list.ForEach(x => x.PropertyChanged += OnPropertyChanged);
            if (replace)
            {
                _filters.ForEach(x => x.PropertyChanged -= OnPropertyChanged);
                _filters = list;
                GetEnabledFilters();
                EnabledFiltersChanged?.Invoke();
                Cleared?.Invoke();
            }
            else
            {
                // In append mode the enabled list is rebuilt, so enabled filters loaded from
                // the file join it at once.
                _filters.AddRange(list);
                GetEnabledFilters();
                EnabledFiltersChanged?.Invoke();
                Update?.Invoke();
            }

        }

        /// <summary>
        /// Метод для создания фильтров заданного типа
        /// </summary>
        /// <param name="type">Тип фильтра</param>
        /// <returns>Возвращает экземпляр фильтра заданного типа</returns>
        private Filter CreateFilter(EFilterType type)
        {
            switch (type)
            {
                case EFilterType.General:
                    return new GeneralFilter(_project);
                case EFilterType.System:
                    return new SystemFilter(_project);
                case EFilterType.Application:
                    return new ApplicationFilter(_project);
                case EFilterType.Motor:
                    return new MotorFilter(_project);
                case EFilterType.Boot:
                    return new BootFilter(_project);
                case EFilterType.Object:
                    return new ObjectFilter(_project);
                case EFilterType.Info:
                    return new InfoFilter(_project);
                case EFilterType.File:
                    return new FileFilter(_project);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Метод для получения списка всех включенных фильтров
        /// </summary>
        private void GetEnabledFilters()
        {
            // Makes a new list each time, so an EnabledFilters reference taken earlier keeps the
            // old contents.
            _enabledFilters = _filters.FindAll(x => x.Enabled);
        }

        private void OnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            switch (e.PropertyName)
            {
                case "Type":
                    ((Filter)sender).PropertyChanged -= OnPropertyChanged;
                    SelectedFilterTypeChanged?.Invoke();
                    break;
                case "Enabled":
                    GetEnabledFilters();
                    EnabledFiltersChanged?.Invoke();
                    break;
            }
            Update?.Invoke();
        }

    }
}
