/*
 * Holds the settings of one numbered interface and reports each change through PropertyChanged.
 * Every setter returns early when the value is unchanged, so handlers see only real changes.
 * UniqueMessages looks up the repository keyed by Number in the project's MessageManager. Clone
 * copies the four settings into a new instance bound to the same Project.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;

using CommonInfrastructure.IO.Xml;

namespace SyraVik.Workshop.BufferManagement
{
    [Serializable]
    public class CanInterface : INotifyPropertyChanged, ICloneable
    {
        private byte _number;
        private bool _enabledProtocolSyravik;
        private bool _enabledDecoder;
        private string _decoderPath;

        public byte Number
        {
            get => _number;
            set
            {
                if(_number == value) return;
                _number = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledProtocolSyravik
        {
            get => _enabledProtocolSyravik;
            set
            {
                if(_enabledProtocolSyravik == value) return;
                _enabledProtocolSyravik = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledDecoder
        {
            get => _enabledDecoder;
            set
            {
                if(_enabledDecoder == value) return;
                _enabledDecoder = value;
                OnPropertyChanged();
            }
        }

        public string DecoderPath
        {
            get => _decoderPath;
            set
            {
                if(_decoderPath == value) return;
                _decoderPath = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Returns null when there is no MessageManager or no repository under Number; otherwise it
        /// returns that repository's messages with duplicates removed by Distinct. It reads Project
        /// first, so the instance must have been built with a project.
        /// </summary>
        public IEnumerable<Message> UniqueMessages => Project.MessageManager == null || !Project.MessageManager.Repositories.ContainsKey(Number) ? null : Project.MessageManager?.Repositories[Number].Get().Distinct();
        protected Project Project { get; }
        public CanInterface() { }
        public CanInterface(Project project) => Project = project;

        /// <summary>
        /// Copies through the setters; a fresh instance has no PropertyChanged subscribers, so no
        /// handler runs.
        /// </summary>
        public CanInterface(CanInterface @interface, Project project) : this(project)
        {
            Number = @interface.Number;
            EnabledProtocolSyravik = @interface.EnabledProtocolSyravik;
            EnabledDecoder = @interface.EnabledDecoder;
            DecoderPath = @interface.DecoderPath;
        }

        #region INotifyPropertyChanged/ICloneable Members

        public event PropertyChangedEventHandler PropertyChanged;

        [Annotations.NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([System.Runtime.CompilerServices.CallerMemberName]string propertyName = null) => PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));

        #endregion

        public object Clone() => new CanInterface(this, Project);
    }
}
