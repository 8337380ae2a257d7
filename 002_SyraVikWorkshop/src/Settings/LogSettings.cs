/*
 * Keeps the display settings of a message log view: a general UI customization, a data-area
 * customization, the grid's columns, the grid appearance and a refresh period. A second class
 * holds the same five parts for a view of unique CAN messages. Each part sits in a private field
 * that starts null; on first read its getter returns the class's static default and stores that
 * same instance. Setters replace a part by reference and raise PropertyChanged. Clone goes through
 * the copy constructor, which reads every part through its getter and clones it, so a clone owns
 * separate objects.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.Settings.Enums;

namespace SyraVik.Workshop.Settings
{
    [Serializable]
    public class LogSettings : ICloneable, INotifyPropertyChanged
    {
        /// <summary>
        /// Column layout of the grid. It stays null until it is assigned or first read; after a
        /// first read it holds the static default array itself.
        /// </summary>
        GridColumnCustomization[] _controlGridColumnsCustomization;

        /// <summary>
        /// The UI and data-area defaults differ only in font face: Arial 9 for the UI and Consolas
        /// 9 for data. Their colours come from ToArgb cast to uint, which keeps the 32 ARGB bits,
        /// so white's -1 is stored as 0xFFFFFFFF and black as 0xFF000000.
        /// </summary>
        ControlCustomization _controlCustomizationUI;
        ControlCustomization _controlCustomizationData;
        ControlGridCustomization _controlGridCustomization;
        ControlRefreshCustomization _controlRefreshCustomization;


        /// <summary>
        /// Leaves every field null, so each part reads as its static default until something
        /// assigns it.
        /// </summary>
        public LogSettings()
        {
        }

        public LogSettings(LogSettings settings)
        {
            // The source's getters run here, so a part that is null in the source is first filled
            // with the shared default and then cloned. The copy therefore never holds the static
            // default objects themselves.
            ControlCustomizationUI = (ControlCustomization) settings.ControlCustomizationUI.Clone();
            ControlCustomizationData = (ControlCustomization) settings.ControlCustomizationData.Clone();
            // Each column is copied too, so editing one column of the copy leaves the source as it
            // was.
            ControlGridColumnsCustomized = Array.ConvertAll(settings.ControlGridColumnsCustomized, column => (GridColumnCustomization) column.Clone());
            // Grid appearance and refresh period are cloned the same way; a null settings argument
            // throws NullReferenceException at the first read above.
            ControlGridCustomization = (ControlGridCustomization) settings.ControlGridCustomization.Clone();
            ControlRefreshCustomization = (ControlRefreshCustomization) settings.ControlRefreshCustomization.Clone();
        }

        /// <summary>
        ///     Настройки общих визуальных компонентов
        /// </summary>
        public ControlCustomization ControlCustomizationUI
        {
            // No copy is made. Until a value is set, every LogSettings that reads this property
            // gets the same static DefaultControlCustomizationUI, so a change made through it
            // reaches each such instance and the default itself. Assigning null is accepted, and
            // the next read falls back to the default again.
            get => _controlCustomizationUI ?? (_controlCustomizationUI = DefaultControlCustomizationUI);
            set
            {
                // References are compared, so assigning an equal but distinct object still raises
                // PropertyChanged, while assigning the current object again does not. Changes made
                // inside the object are not reported by this class, since it does not subscribe to
                // them.
                if (_controlCustomizationUI == value) return;
                _controlCustomizationUI = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Настройки визуальных компонентов в области данных
        /// </summary>
        public ControlCustomization ControlCustomizationData
        {
            get => _controlCustomizationData ?? (_controlCustomizationData = DefaultControlCustomizationData);
            set
            {
                if (_controlCustomizationData == value) return;
                _controlCustomizationData = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Коллекция колонок в сетки
        /// </summary>
        public GridColumnCustomization[] ControlGridColumnsCustomized
        {
            // While unset, this returns the static default array itself, so the array and its
            // GridColumnCustomization elements are shared by every instance still on defaults.
            get => _controlGridColumnsCustomization ??
                   (_controlGridColumnsCustomization = DefaultControlGridColumnsCustomization);
            set
            {
                // Only references are compared. Handing back the same array after editing its
                // elements raises nothing, so listeners are told only when a different array is
                // assigned.
                if (_controlGridColumnsCustomization == value) return;

                _controlGridColumnsCustomization = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Настройки отображения таблицы
        /// </summary>
        public ControlGridCustomization ControlGridCustomization
        {
            // Falls back to a grid default with EnabledGrid false, a row height of 20 and an
            // opaque grid colour whose red, green and blue are all 0xF4; that object is stored,
            // not copied.
            get => _controlGridCustomization ?? (_controlGridCustomization = DefaultControlGridCustomization);
            set
            {
                if (_controlGridCustomization == value) return;
                _controlGridCustomization = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Временной период обновления показаний
        /// </summary>
        public ControlRefreshCustomization ControlRefreshCustomization
        {
            // Falls back to DefaultControlRefreshCustomization, whose RefreshPeriod is 1000; as
            // with the other parts, the default object is stored rather than copied.
            get => _controlRefreshCustomization ?? (_controlRefreshCustomization = DefaultControlRefreshCustomization);
            set
            {
                if (_controlRefreshCustomization == value) return;
                _controlRefreshCustomization = value;
                OnPropertyChanged();
            }
        }


        /// <summary>
        ///     Стандартное отображение списка колонок
        /// </summary>
        public static readonly GridColumnCustomization[] DefaultControlGridColumnsCustomization =
        {
            new GridColumnCustomization
            {
                // Each column's Index equals its position in the array, from 0 to 9, and Inherit
                // is None. Widths run from 50 for Delta to 185 for Data, 782 in total.
                ContentHorizontalAlignment = HorizontalAlignment.Right,
                Header = "#",
                Index = 0,
                Inherit = EInheritance.None,
                Name = "Number",
                Width = 60
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Right,
                Header = "Id",
                Index = 1,
                Inherit = EInheritance.None,
                Name = "Identifier",
                Width = 72
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Center,
                Header = "CAN",
                Index = 2,
                Inherit = EInheritance.None,
                Name = "NumberCan",
                Width = 60
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Decode",
                Index = 3,
                Inherit = EInheritance.None,
                Name = "Decode",
                Width = 55
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "1  2  3  4  5  6  7  8",
                Index = 4,
                Inherit = EInheritance.None,
                Name = "Data",
                Width = 185
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Right,
                Header = "Cycle",
                Index = 5,
                Inherit = EInheritance.None,
                Name = "Cycle",
                Width = 60
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Local Time",
                Index = 6,
                Inherit = EInheritance.None,
                Name = "LocalTime",
                Width = 100
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Right,
                Header = "Delta",
                Index = 7,
                Inherit = EInheritance.None,
                Name = "Delta",
                Width = 50
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Info",
                Index = 8,
                Inherit = EInheritance.None,
                Name = "Info",
                Width = 60
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Label",
                Index = 9,
                Inherit = EInheritance.None,
                Name = "Label",
                Width = 80
            }
        };

        /// <summary>
        ///     Стандартное отображение UI-отображение ListView
        /// </summary>
        public static readonly ControlCustomization DefaultControlCustomizationUI = new ControlCustomization
        {
            BackgroundColor = (uint) System.Drawing.Color.White.ToArgb(),
            FontSettings = new FontSettings(new System.Drawing.Font("Arial", 9)),
            ForegroundColor = (uint) System.Drawing.Color.Black.ToArgb(),
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Стандартное отображение Data-отображение ListView
        /// </summary>
        public static readonly ControlCustomization DefaultControlCustomizationData = new ControlCustomization
        {
            BackgroundColor = (uint) System.Drawing.Color.White.ToArgb(),
            FontSettings = new FontSettings(new System.Drawing.Font("Consolas", 9)),
            ForegroundColor = (uint) System.Drawing.Color.Black.ToArgb(),
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Стандартное отображение таблицы
        /// </summary>
        public static readonly ControlGridCustomization DefaultControlGridCustomization = new ControlGridCustomization
        {
            ColorGrid = System.Drawing.Color.FromArgb(0xFF, 0xF4, 0xF4, 0xF4),
            EnabledGrid = false,
            HeightGridRow = 20,
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Временной период обновления показаний по умолчанию
        /// </summary>
        public static readonly ControlRefreshCustomization DefaultControlRefreshCustomization =
            new ControlRefreshCustomization
            {
                Inherit = EInheritance.None,
                RefreshPeriod = 1000
            };

        #region Implementation of INotifyPropertyChanged

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            // A call from the ControlCustomizationData setter reports "ControlCustomizationData"
            // through CallerMemberName; with no subscribers, nothing happens.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion

        #region Implementation of ICloneable

        /// <inheritdoc />
        public object Clone()
        {
            // Returns a LogSettings whose five parts are all fresh clones. Handlers attached to
            // this object's PropertyChanged are not carried over, because the copy constructor
            // creates a new object with no subscribers.
            return new LogSettings(this);
        }

        #endregion
    }

    /// <summary>
    /// Uses the same five parts and fallback rules as LogSettings, but with its own static
    /// defaults. The two classes share no default instances, so a change made through one class's
    /// defaults leaves the other's as they were.
    /// </summary>
    [Serializable]
    public class UniqueMessagesCanInterfaceSettings : ICloneable, INotifyPropertyChanged
    {
        GridColumnCustomization[] _controlGridColumnsCustomization;

        ControlCustomization _controlCustomizationUI;
        ControlCustomization _controlCustomizationData;
        ControlGridCustomization _controlGridCustomization;
        ControlRefreshCustomization _controlRefreshCustomization;

        #region Defaults

        /// <summary>
        ///     Стандартное отображение списка колонок
        /// </summary>
        public static readonly GridColumnCustomization[] DefaultControlGridColumnsCustomization =
        {
            new GridColumnCustomization
            {
                // Seven columns, with Index 0 to 6 equal to their positions. Widths total 597, and
                // Data at 185 is the widest. Here Data is centred and Identifier is left aligned,
                // while in the LogSettings default Identifier is right aligned.
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Id",
                Index = 0,
                Inherit = EInheritance.None,
                Name = "Identifier",
                Width = 72
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Center,
                Header = "Data",
                Index = 1,
                Inherit = EInheritance.None,
                Name = "Data",
                Width = 185
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Local Time",
                Index = 2,
                Inherit = EInheritance.None,
                Name = "LocalTime",
                Width = 100
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Count",
                Index = 3,
                Inherit = EInheritance.None,
                Name = "Count",
                Width = 50
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Period",
                Index = 4,
                Inherit = EInheritance.None,
                Name = "Period",
                Width = 50
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Decode",
                Index = 5,
                Inherit = EInheritance.None,
                Name = "Decode",
                Width = 60
            },
            new GridColumnCustomization
            {
                ContentHorizontalAlignment = HorizontalAlignment.Left,
                Header = "Info",
                Index = 6,
                Inherit = EInheritance.None,
                Name = "Info",
                Width = 80
            }
        };

        /// <summary>
        ///     Стандартное отображение UI-отображение ListView
        /// </summary>
        public static readonly ControlCustomization DefaultControlCustomizationUI = new ControlCustomization
        {
            BackgroundColor = (uint) System.Drawing.Color.White.ToArgb(),
            FontSettings = new FontSettings(new System.Drawing.Font("Arial", 9)),
            ForegroundColor = (uint) System.Drawing.Color.Black.ToArgb(),
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Стандартное отображение Data-отображение ListView
        /// </summary>
        public static readonly ControlCustomization DefaultControlCustomizationData = new ControlCustomization
        {
            BackgroundColor = (uint) System.Drawing.Color.White.ToArgb(),
            FontSettings = new FontSettings(new System.Drawing.Font("Consolas", 9)),
            ForegroundColor = (uint) System.Drawing.Color.Black.ToArgb(),
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Стандартное отображение таблицы
        /// </summary>
        public static readonly ControlGridCustomization DefaultControlGridCustomization = new ControlGridCustomization
        {
            ColorGrid = System.Drawing.Color.FromArgb(0xFF, 0xF4, 0xF4, 0xF4),
            EnabledGrid = false,
            HeightGridRow = 20,
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Временной период обновления показаний по умолчанию
        /// </summary>
        public static readonly ControlRefreshCustomization DefaultControlRefreshCustomization =
            new ControlRefreshCustomization
            {
                Inherit = EInheritance.None,
                RefreshPeriod = 1000
            };

        #endregion Defaults

        /// <summary>
        /// Starts with every part null; each getter then supplies and keeps this class's static
        /// default.
        /// </summary>
        public UniqueMessagesCanInterfaceSettings()
        {
        }

        /// <summary>
        /// Reads through the getters, so parts still unset are copied from the defaults. Each column
        /// is copied, as in LogSettings.
        /// </summary>
        public UniqueMessagesCanInterfaceSettings(UniqueMessagesCanInterfaceSettings settings)
        {
            ControlCustomizationUI = (ControlCustomization) settings.ControlCustomizationUI.Clone();
            ControlCustomizationData = (ControlCustomization) settings.ControlCustomizationData.Clone();
            ControlGridColumnsCustomized = Array.ConvertAll(settings.ControlGridColumnsCustomized, column => (GridColumnCustomization) column.Clone());
            ControlGridCustomization = (ControlGridCustomization) settings.ControlGridCustomization.Clone();
            ControlRefreshCustomization = (ControlRefreshCustomization) settings.ControlRefreshCustomization.Clone();
        }


        /// <summary>
        ///     Настройки общих визуальных компонентов
        /// </summary>
        public ControlCustomization ControlCustomizationUI
        {
            // The static default itself is stored, so until a value is assigned, all instances
            // read and modify the same object.
            get => _controlCustomizationUI ?? (_controlCustomizationUI = DefaultControlCustomizationUI);
            set
            {
                if (_controlCustomizationUI == value) return;
                _controlCustomizationUI = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Настройки визуальных компонентов в области данных
        /// </summary>
        public ControlCustomization ControlCustomizationData
        {
            get => _controlCustomizationData ?? (_controlCustomizationData = DefaultControlCustomizationData);
            set
            {
                if (_controlCustomizationData == value) return;
                _controlCustomizationData = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Коллекция колонок в сетки
        /// </summary>
        public GridColumnCustomization[] ControlGridColumnsCustomized
        {
            // While unset, this yields the shared seven-column default array. Writing into its
            // elements changes the default for every instance still using it and raises no
            // PropertyChanged.
            get => _controlGridColumnsCustomization ??
                   (_controlGridColumnsCustomization = DefaultControlGridColumnsCustomization);
            set
            {
                if (_controlGridColumnsCustomization == value) return;

                _controlGridColumnsCustomization = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Настройки отображения таблицы
        /// </summary>
        public ControlGridCustomization ControlGridCustomization
        {
            get => _controlGridCustomization ?? (_controlGridCustomization = DefaultControlGridCustomization);
            set
            {
                if (_controlGridCustomization == value) return;
                _controlGridCustomization = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Временной период обновления показаний
        /// </summary>
        public ControlRefreshCustomization ControlRefreshCustomization
        {
            get => _controlRefreshCustomization ?? (_controlRefreshCustomization = DefaultControlRefreshCustomization);
            set
            {
                if (_controlRefreshCustomization == value) return;
                _controlRefreshCustomization = value;
                OnPropertyChanged();
            }
        }

        #region Implementation of ICloneable

        /// <inheritdoc />
        public object Clone()
        {
            // Clones through the copy constructor; handlers attached to PropertyChanged stay with
            // the source.
            return new UniqueMessagesCanInterfaceSettings(this);
        }

        #endregion

        #region Implementation of INotifyPropertyChanged

        /// <inheritdoc />
        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion
    }
}
