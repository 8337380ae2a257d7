/*
 * Serializable display settings for the log view: font size, grid lines, refresh period, the
 * Revers flag and the column layout. Each scalar setter raises PropertyChanged only when the value
 * changes, using the caller's property name. The columns start from a built-in set of ten.
 * ColumnsNamesPairIndexes builds, on first access, a lookup from each column name to its index in
 * Columns.
 */
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.Settings;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Logs
{
    [Serializable]
    public class LogSettings : INotifyPropertyChanged
    {
        /// <summary>
        /// Cache behind ColumnsNamesPairIndexes. It is excluded from serialization and is built
        /// from Columns the first time it is read.
        /// </summary>
        [NonSerialized] private Dictionary<string, int> _columnsNamesPairIndexes;

        // Design
        private bool _grid;
        private int _fontSize;        
        
        // Main
        private uint _refreshPeriod;

        //Edit
        private bool _revers;

        public int FontSize
        {
            get { return _fontSize; }
            set
            {
                if (_fontSize == value) return;
                _fontSize = value;
                OnPropertyChanged();
            }
        }

        public bool Grid
        {
            get { return _grid; }
            set
            {
                if (_grid == value) return;
                _grid = value;
                OnPropertyChanged();
            }
        }

        public uint RefreshPeriod
        {
            get { return _refreshPeriod; }
            set
            {
                if (value == _refreshPeriod) return;
                _refreshPeriod = value;
                OnPropertyChanged();
            }
        }

        public bool Revers
        {
            get { return _revers; }
            set
            {
                if (_revers == value) return;
                _revers = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// XmlSerializer writes and reads this public property, so stored columns, when present,
        /// replace the defaults set in the constructor.
        /// </summary>
        public ColumnSettings[] Columns { get; set; }

        [XmlIgnore]
        public Dictionary<string, int> ColumnsNamesPairIndexes
        {
            get
            {
                // When two columns share a Name, the first index is kept, so names A, B, A map A
                // to 0. The loop reads through the property, which returns the field just assigned
                // above.
                if (_columnsNamesPairIndexes == null)
                {
                    _columnsNamesPairIndexes = new Dictionary<string, int>(Columns.Length);
                    for (int i = 0; i < Columns.Length; i++)
                    {
                        if (!ColumnsNamesPairIndexes.ContainsKey(Columns[i].Name))
                            ColumnsNamesPairIndexes.Add(Columns[i].Name, i);
                    }
                }

                return _columnsNamesPairIndexes;
            }
        }

        /// <summary>
        /// Default layout used by the constructor. The Data header lists byte slots 1 to 8. Columns
        /// is given this same array instance, so changing its entries also changes these defaults.
        /// </summary>
        private ColumnSettings[] _defaultColumnSettings = 
        {
            new ColumnSettings{Name = "Number", Width = 60, Header = "#", HorizontalAlignment = HorizontalAlignment.Right},
            new ColumnSettings{Name = "Identifier", Width = 72, Header = "Id", HorizontalAlignment = HorizontalAlignment.Right},
            new ColumnSettings{Name = "NumberCan", Width = 35, Header = "CAN", HorizontalAlignment = HorizontalAlignment.Center},
            new ColumnSettings{Name = "Decode", Width = 55, Header = "Decode", HorizontalAlignment = HorizontalAlignment.Left},
            new ColumnSettings{Name = "Data", Width = 185, Header = "1  2  3  4  5  6  7  8", HorizontalAlignment = HorizontalAlignment.Left},
            new ColumnSettings{Name = "Cycle", Width = 60, Header = "Cycle", HorizontalAlignment = HorizontalAlignment.Right},
            new ColumnSettings{Name = "LocalTime", Width = 100, Header = "Local Time", HorizontalAlignment = HorizontalAlignment.Left},
            new ColumnSettings{Name = "Delta", Width = 50, Header = "Delta", HorizontalAlignment = HorizontalAlignment.Right},
            new ColumnSettings{Name = "Info", Width = 60, Header = "Info", HorizontalAlignment = HorizontalAlignment.Left},
            new ColumnSettings{Name = "Label", Width = 80, Header = "Label", HorizontalAlignment = HorizontalAlignment.Left},
        };

        /// <summary>
        /// The setters raise PropertyChanged here, but no handler can be attached yet during
        /// construction.
        /// </summary>
        public LogSettings()
        {
            RefreshPeriod = 1000;
            FontSize = 9;
            Columns = _defaultColumnSettings;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
