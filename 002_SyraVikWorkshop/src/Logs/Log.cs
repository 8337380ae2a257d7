/*
 * Builds a compact map from displayed row numbers to record positions, using the project's enabled
 * filters. FillIndexDisplayMessageList scans the loaded PositionRange in blocks of 0x10000 records
 * of 16 bytes each. It keeps the positions that an accessible filter accepts and merges
 * consecutive hits into IntRange runs, while _sumRangesList keeps the number of rows before each
 * run. GetPositionMessage turns a row back into a file position by a binary search over those
 * offsets. Every change in the filter repository rebuilds the map.
 */
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Repositories;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SyraVik.Workshop.Logs
{
    public class Log
    {
        private Project _project;



        /// <summary>
        /// Index k holds the total length of Ranges[0..k-1], so it starts at 0 and rises strictly.
        /// It is filled only when filters are enabled, because the single unfiltered range needs no
        /// offset.
        /// </summary>
        private List<int> _sumRangesList;

        public List<IntRange> Ranges { get; private set; }

        public List<int> IndexDisplayMessageList { get; private set; }

        /// <summary>
        /// Ranges are inclusive, so [10..12] and [20..24] give 3 + 5 = 8 rows.
        /// </summary>
        public int IndexDisplayMessageListCount
        {
            get
            {
                var sum = 0;
                foreach (var range in Ranges)
                    sum += range.End - range.Start + 1;
                return sum;
            }
        }

        public event Action IndexDisplayMessageListChanged;


        public Log(Project project)
        {
            Initialize(project);
        }

        public void Initialize(Project project)
        {
            _project = project;
            
            _sumRangesList = new List<int>();
            IndexDisplayMessageList = new List<int>();
            Ranges = new List<IntRange>();

            InitializeEvents();
        }

        /// <summary>
        /// Does nothing until a file range is known. With no enabled filters, the whole
        /// PositionRange becomes one range. Otherwise each record is tested against the filters in
        /// order, and the first filter that is accessible and accepts it marks the position as
        /// shown.
        /// </summary>
        public void FillIndexDisplayMessageList()
        {
            if (_project.MessageManager.PositionRange == null) return;

            Ranges.Clear();
            _sumRangesList.Clear();

            var filters = _project.FilterManager.Repository.GetEnabled();

            if (filters.Any())
            {
                int start = _project.MessageManager.PositionRange.Start;
                int end = _project.MessageManager.PositionRange.End;

                int startRange = -1;
                int lastRange = -1;

                int lastSum = 0;

                while (start < end)
                {
                    var bytes = _project.FileManager.Repository.GetRange(start, 0x10000);
                    for (var i = 0; i < bytes.Length; i += 0x10)
                    {
                        int position = start + (i >> 4);
                        // A record whose first byte has a low nibble above 8 is skipped without
                        // being converted.
                        if ((bytes[i] & 0xF) > 8) continue;
                        stLogMsgPage mes = MessageConverter.ConvertPackageToMessage(ref bytes, i);
                        foreach (Filter filter in filters)
                        {
                            if (!filter.Accessible() || !filter.Applicable(mes, position)) continue;
                            
                            if (startRange == -1)
                                startRange = position;
                            if (lastRange == -1)
                                lastRange = startRange;
                            // A gap since the last accepted position closes the current run. For
                            // example, hits at 10, 11, 12 and then 20 store run [10..12] with
                            // offset 0, and the next run starts at 20 with offset 3.
                            if (lastRange != position && position-1 != lastRange)
                            {
                                Ranges.Add(new IntRange(startRange, lastRange));
                                _sumRangesList.Add(lastSum);
                                lastSum += lastRange - startRange + 1;
                                startRange = position;
                                lastRange = position;
                            }
                            else
                            {
                                lastRange = position;
                            }
                            // One accepting filter is enough, so the remaining filters are not
                            // asked about this record.
                            break;
                        }
                    }
                    start += 0x10000;
                }

                // The run still open after the scan is stored here. If nothing matched, Ranges
                // stays empty.
                if (startRange != -1)
                {
                    Ranges.Add(new IntRange(startRange, lastRange));
                    _sumRangesList.Add(lastSum);
                }
            }
            else
            {
                Ranges.Add(new IntRange(_project.MessageManager.PositionRange.Start, _project.MessageManager.PositionRange.End));
            }

            IndexDisplayMessageListChanged?.Invoke();
        }

        /// <summary>
        /// Ranges must hold at least one range. With a single range, the row is simply an offset
        /// from its start: row 5 in [100..200] gives 105.
        /// </summary>
        public int GetPositionMessage(int positionInList)
        {
            if (Ranges.Count <= 1) return positionInList + Ranges[0].Start;

            int startIndex = 0, 
                finishIndex = Ranges.Count - 1, 
                averageIndex = 0,
                foundIndex = 0;
            // Binary search for the last range whose start offset is at most positionInList.
            // Ranges [10..12],[20..24] give offsets 0,3; row 4 gives 4 - 3 + 20 = 21.
            while (true)
            {
                // When the window has narrowed to two neighbours, the later one wins if its offset
                // does not exceed the row.
                if (finishIndex - startIndex == 1)
                {
                    foundIndex = _sumRangesList[finishIndex] <= positionInList ? finishIndex : startIndex;
                    break;
                }
                averageIndex = startIndex + (finishIndex - startIndex) / 2;
                if (_sumRangesList[averageIndex] == positionInList)
                {
                    foundIndex = averageIndex;
                    break;
                }
                if (_sumRangesList[averageIndex] < positionInList) startIndex = averageIndex;
                if (_sumRangesList[averageIndex] > positionInList) finishIndex = averageIndex;
            }
            // The offset of run 0 is always 0, so the ternary gives the same value as reading
            // _sumRangesList[0].
            return positionInList - (foundIndex == 0 ? 0 : _sumRangesList[foundIndex]) + Ranges[foundIndex].Start; 
        }

        #region Initialize and Events
        /// <summary>
        /// Every change to the filter repository, whether of one filter or many, leads to a full
        /// rebuild through the handlers below.
        /// </summary>
        private void InitializeEvents()
        {
            _project.FilterManager.Repository.Added += RepositoryOnAdded;
            _project.FilterManager.Repository.AddedRange += RepositoryOnAddedRange;
            _project.FilterManager.Repository.Edited += RepositoryOnEdited;
            _project.FilterManager.Repository.EditedRange += RepositoryOnEditedRange;
            _project.FilterManager.Repository.Removed += RepositoryOnRemoved;
            _project.FilterManager.Repository.RemovedAll += RepositoryOnRemovedAll;
        }

        #endregion

        #region Events Handlers
        private void RepositoryOnAdded(Filter obj)
        {
            FillIndexDisplayMessageList();
        }

        private void RepositoryOnAddedRange(IEnumerable<Filter> obj)
        {
            FillIndexDisplayMessageList();
        }

        private void RepositoryOnEdited(Filter obj)
        {
            FillIndexDisplayMessageList();
        }

        private void RepositoryOnEditedRange(IEnumerable<Filter> obj)
        {
            FillIndexDisplayMessageList();
        }

        private void RepositoryOnRemoved(Filter obj)
        {
            FillIndexDisplayMessageList();
        }

        private void RepositoryOnRemovedAll()
        {
            FillIndexDisplayMessageList();
        }
        #endregion
    }
}
