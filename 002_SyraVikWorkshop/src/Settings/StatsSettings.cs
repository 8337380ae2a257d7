/*
 * Holds display settings for a statistics table: font size, row height, a grid flag, a refresh
 * period and a set of column definitions. Each scalar property setter compares against the stored
 * value and raises PropertyChanged only on a real change, so bound views refresh once per actual
 * edit. The constructor fills in the defaults.
 */
namespace SyraVik.Workshop.Settings
{
    [System.Serializable]
    public class StatsSettings : System.ComponentModel.INotifyPropertyChanged
    {
        [Annotations.NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([System.Runtime.CompilerServices.CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private bool _grid;
        private int _fontSize;
        private uint _heightRow;
        private uint _refreshPeriod;

        public int FontSize
        {
            get => _fontSize;

            set
            {
                // Returning early on an equal value keeps listeners from reacting to no-op
                // assignments, for example re-setting 9 when FontSize is already 9.
                if (_fontSize == value) return;
                _fontSize = value;
                OnPropertyChanged();
            }
        }

        public uint HeightRow
        {
            get => _heightRow;

            set
            {
                if (value == _heightRow) return;
                _heightRow = value;

                OnPropertyChanged();
            }
        }

        public bool Grid
        {
            get => _grid;

            set
            {
                if (_grid == value) return;
                _grid = value;
                OnPropertyChanged();
            }
        }

        public uint RefreshPeriod
        {
            get => _refreshPeriod;

            set
            {
                if (value == _refreshPeriod) return;
                _refreshPeriod = value;

                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Unlike the scalar properties, replacing Columns raises no PropertyChanged.
        /// </summary>
        public ColumnSettings[] Columns { get; set; }
        /// <summary>
        /// Seven default columns, each with a name, a width in pixels and a header text; being an
        /// instance field, every StatsSettings builds its own array.
        /// </summary>
        private ColumnSettings[] _defaultColumnSettings = new[]
        {
                new ColumnSettings {Name = "Identifier", Width = 72, Header = "Id"}
            ,   new ColumnSettings {Name = "Data", Width = 185, Header = "Data"}
            ,   new ColumnSettings {Name = "LocalTime", Width = 100, Header = "Local Time"}
            ,   new ColumnSettings {Name = "Count", Width = 50, Header = "Count"}
            ,   new ColumnSettings {Name = "Period", Width = 50, Header = "Period"}
            ,   new ColumnSettings {Name = "Decode", Width = 60, Header = "Decode"}
            ,   new ColumnSettings {Name = "Info", Width = 80, Header = "Info"}
        };
        /// <summary>
        /// Going through the property setters here also raises PropertyChanged. HeightRow and Grid
        /// keep their defaults of 0 and false.
        /// </summary>
        public StatsSettings()
        {
            FontSize = 9;
            RefreshPeriod = 120;

            // Columns and _defaultColumnSettings refer to the same array object, so edits to
            // Columns elements also change these defaults.
            Columns = _defaultColumnSettings;
        }
    }
}
