/*
 * Keeps a filtered list of record positions for the log view, stored through a LogManager, and
 * also keeps those positions as contiguous IntRange runs. Update scans PositionRange in blocks of
 * 0x10000 records, asks the enabled filters about each record, and passes each accepted position
 * to Manager.SetPosition before saving. When the filter set is unchanged, the scan resumes from
 * the end of the range processed last time. Server start and pause events switch Count between the
 * live stream length and a cached value.
 */
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Projects;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SyraVik.Workshop.Logs
{
    public class LogTest
    {
        private Project _project;

        /// <summary>
        /// Holds the row count cached on pause or after Update. It is set to -1 when the server
        /// starts, while Count reads the stream directly.
        /// </summary>
        private int _lastCount;
        private IEnumerable<Filter> _lastFilters;
        private BufferManagement.IntRange _lastRange;

        public LogManager Manager { get; private set; }

        public event Action Updated;
        /// <summary>
        /// While the server runs, the count is the manager's stream length divided by 4, so a
        /// 400-byte stream gives 100. A missing manager or repository gives 0.
        /// </summary>
        public int Count => _project.Server.State == Enums.EServerState.Started
            ? (int)(Manager?.Repository?.Stream.Length >> 2 ?? 0)
            : _lastCount;

        public List<BufferManagement.IntRange> Ranges { get; private set; }

        public int this[int index]
        {
            get { return Manager.GetPosition(index); }
        }

        public LogTest(Project project)
        {
            Initialized(project);
        }

        private void Initialized(Project project)
        {
            _project = project;
            Manager = new LogManager(_project);
            Ranges = new List<BufferManagement.IntRange>();
            InitializeEvents();
        }

        public void Update()
        {
            if (_project.MessageManager.PositionRange == null) return;
            
            var filters = _project.FilterManager.Repository.GetEnabled();

            // When object.Equals reports that the enumerable from GetEnabled differs from the one
            // kept last time, the manager's data and Ranges are discarded and the scan starts
            // over.
            bool refreshed = !Equals(filters, _lastFilters);
            if (refreshed)
            {
                Manager.Dispose();
                Ranges.Clear();
            }

            if (filters.Any())
            {
                // With an unchanged filter set the scan continues from the end of the last range
                // seen, so only newer records are visited. The first Update starts at
                // PositionRange.Start.
                var start = refreshed ? _project.MessageManager.PositionRange.Start : (_lastRange?.End ?? _project.MessageManager.PositionRange.Start);
                int end = _project.MessageManager.PositionRange.End;

                int firstIndexRange = -1;
                int lastIndexRange = -1;
                
                while (start <= end)
                {
                    var bytes = _project.FileManager.Repository.GetRange(start, 0x10000);
                    for (var i = 0; i < bytes.Length; i += 0x10)
                    {
                        int position = start + (i >> 4);
                        // The last block may reach past PositionRange.End, and records beyond it
                        // are not considered.
                        if (position > end) break;
                        var mes = MessageConverter.ConvertPackageToMessage(ref bytes, i);
                        if (mes.Len > 8) continue;
                        foreach (Filter filter in filters)
                        {
                            if (!filter.Accessible() || !filter.Applicable(mes, position)) continue;
                            if (firstIndexRange == -1) firstIndexRange = position;
                            if (lastIndexRange == -1) lastIndexRange = firstIndexRange;
                            // Runs are built as in Log: a gap after the last accepted position
                            // closes the run. Hits at 5, 6 and 9 store [5..6] and start a new run
                            // at 9.
                            if (lastIndexRange != position && position - 1 != lastIndexRange)
                            {
                                Ranges.Add(new BufferManagement.IntRange(firstIndexRange, lastIndexRange));
                                firstIndexRange = position;
                                lastIndexRange = position;
                            }
                            else
                            {
                                lastIndexRange = position;
                            }
                            // Each accepted record is also handed to the manager, which is what
                            // the indexer and Count read from.
                            Manager.SetPosition(position);
                            break;
                        }
                    }

                    start += 0x10000;
                }

                if (firstIndexRange != -1)
                    Ranges.Add(new BufferManagement.IntRange(firstIndexRange, lastIndexRange));
            }
            else
            {
                // With no enabled filters every position is accepted, and Ranges holds the whole
                // PositionRange as a single run.
                var start = refreshed ? _project.MessageManager.PositionRange.Start : (_lastRange?.End ?? _project.MessageManager.PositionRange.Start);
                for (var i = start; i <= _project.MessageManager.PositionRange.End; i++)
                    Manager.SetPosition(i);

                Ranges.Add(new BufferManagement.IntRange(_project.MessageManager.PositionRange.Start, _project.MessageManager.PositionRange.End));
            }

            _lastFilters = filters;
            _lastRange = _project.MessageManager.PositionRange;

            // The cached count is taken after Save, as the manager's stream length divided by 4.
            Manager.Save();
            _lastCount = (int)(Manager.Repository.Stream.Length >> 2);

            Updated?.Invoke();
        }

        /// <summary>
        /// Empties the log list: its positions, ranges and count.
        /// </summary>
        public void Clear()
        {
            Manager.Dispose();
            Ranges.Clear();
            _lastCount = 0;
            Updated?.Invoke();
        }

        #region Initialize and Events
        /// <summary>
        /// Started and Paused only adjust the cached count. The message and filter events all run
        /// Update again.
        /// </summary>
        private void InitializeEvents()
        {
            _project.Server.Started += ServerOnStarted;
            _project.Server.Paused += ServerOnPaused;
            _project.MessageManager.MessagesInitialized += Update;
            _project.FilterManager.Repository.Added += RepositoryOnAdded;
            _project.FilterManager.Repository.AddedRange += RepositoryOnAddedRange;
            _project.FilterManager.Repository.Edited += RepositoryOnEdited;
            _project.FilterManager.Repository.EditedRange += RepositoryOnEditedRange;
            _project.FilterManager.Repository.Removed += RepositoryOnRemoved;
            _project.FilterManager.Repository.RemovedAll += RepositoryOnRemovedAll;
        }

        private void ServerOnPaused()
        {
            _lastCount = (int)(Manager?.Repository?.Stream.Length >> 2 ?? 0);
        }

        private void ServerOnStarted()
        {
            _lastCount = -1;
        }
        #endregion

        #region Events Handlers
        private void RepositoryOnAdded(Filter obj)
        {
            Update();
        }

        private void RepositoryOnAddedRange(IEnumerable<Filter> obj)
        {
            Update();
        }

        private void RepositoryOnEdited(Filter obj)
        {
            Update();
        }

        private void RepositoryOnEditedRange(IEnumerable<Filter> obj)
        {
            Update();
        }

        private void RepositoryOnRemoved(Filter obj)
        {
            Update();
        }

        private void RepositoryOnRemovedAll()
        {
            Update();
        }
        #endregion
    }
}
