/*
 * Display settings for a CAN statistics table: font size, row height, grid, refresh period and the
 * column list. Each scalar setter raises PropertyChanged only when the value actually changes. The
 * name-to-index map of columns is left out of binary and XML serialization and rebuilt lazily from
 * Columns on first read.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.Settings;

namespace SyraVik.Workshop.InterfaceStats
{
    /// <summary> CAN Stats Settings class </summary>
    [Serializable]
    public class CANStatsSettings : INotifyPropertyChanged
    {
        private int _fontSize;
        private uint _heightRow;
        private bool _grid;
        private uint _refreshPeriod;

        /// <summary> Collection of columns settings </summary>
        public ColumnSettings[] Columns { get; set; }

        /// <summary> Font size used in can stats table view </summary>
        public int FontSize
        {
            get => _fontSize;
            set
            {
                // Assigning the same value returns early, so listeners get no event for a no-op
                // assignment; the other setters follow the same pattern.
                if (_fontSize == value)
                    return;
                _fontSize = value;
                OnPropertyChanged();
            }
        }

        /// <summary> HeightRow in cans stats table view </summary>
        public uint HeightRow
        {
            get => _heightRow;
            set
            {
                if (value == _heightRow)
                    return;
                _heightRow = value;
                OnPropertyChanged();
            }
        }

        /// <summary> Grid in can stats table usage </summary>
        public bool Grid
        {
            get => _grid;
            set
            {
                if (_grid == value)
                    return;
                _grid = value;
                OnPropertyChanged();
            }
        }

        /// <summary> Refresh period </summary>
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
        /// After binary deserialization this field is null, so the getter rebuilds the map.
        /// </summary>
        [NonSerialized]
        private Dictionary<string, int> _columnsNamesPairIndexes;
        [XmlIgnore]
        public Dictionary<string, int> ColumnsNamesPairIndexes
        {
            get
            {
                // The map is built once; replacing Columns afterwards leaves the cached map as it
                // was.
                if (_columnsNamesPairIndexes == null)
                {
                    _columnsNamesPairIndexes = new Dictionary<string, int>(Columns.Length);
                    // On duplicate names the first index wins: two "Data" columns at 1 and 4 map
                    // to 1. Inside the loop the property returns the field just assigned.
                    for (var i = 0; i < Columns.Length; i++)
                        if (!ColumnsNamesPairIndexes.ContainsKey(Columns[i].Name))
                            ColumnsNamesPairIndexes.Add(Columns[i].Name, i);
                }

                return _columnsNamesPairIndexes;
            }
        }

        public CANStatsSettings()
        {
            // Set through the properties while nothing can be subscribed yet; HeightRow stays 0
            // and Grid false.
            FontSize = 9;
            RefreshPeriod = 200;
            // Instance field initializers run before the constructor body, so the default array
            // exists here, and each instance gets its own array.
            Columns = _defaultColumnSettings;
        }

        /// <summary>
        /// Name is the key used by ColumnsNamesPairIndexes; Header is separate display text.
        /// </summary>
        private ColumnSettings[] _defaultColumnSettings =
        {
            new ColumnSettings{Name = "Identifier",Width = 72 , Header="Id" },
            new ColumnSettings{ Name = "Data",Width = 185 , Header="Data" },
            new ColumnSettings{ Name = "LocalTime", Width = 100, Header="Local Time"},
            new ColumnSettings{Name = "Count", Width = 50, Header="Count"},
            new ColumnSettings{Name = "Period",Width = 50 , Header="Period" },
            new ColumnSettings{Name = "Decode",Width = 60 , Header="Decode" },
            new ColumnSettings{ Name = "Info",Width = 80, Header="Info" }
        };

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
