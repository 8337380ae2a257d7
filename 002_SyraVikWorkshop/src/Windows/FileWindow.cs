/*
 * Dialog that lets the user choose how a project's file is processed: the whole file, a range of
 * indices or a range of times. Initialize sets the bounds of both range editors from the project's
 * stream. The radio buttons toggle which editor is shown, and OK stores the matching processing
 * method in Result before closing.
 */
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Projects;
using CommonInfrastructure.Common.Core.Units;
using System;
using System.Windows.Forms;

namespace SyraVik.Workshop.Windows
{
    public partial class FileWindow : DialogWindow<IFileProcessing>
    {
        public FileWindow()
        {
            InitializeComponent();
        }
        public FileWindow(Project project)
            : this()
        {
            Initialize(project);
        }

        public void Initialize(Project project)
        {
            // Upper index is (Length - 16) >> 4; for a 176-byte stream that is (176 - 16) / 16 =
            // 10, giving the range 0..10.
            _numericRange.Initialize(0, (int)((project.FileManager.Repository.Stream.Length - 16) >> 4));
            var start = project.DateTimeAnalyzer.SearchFirstDateTimeFromFile((System.IO.FileStream)project.FileManager.Repository.Stream);
            // DateTime(0) acts as the not-found marker, and the last time is searched only when a
            // first time was found.
            var endTime = start != new DateTime(0) ? project.DateTimeAnalyzer.SearchLastDateTimeFromFile((System.IO.FileStream)project.FileManager.Repository.Stream) : new DateTime(0);
            if (start != new DateTime(0) && endTime != new DateTime(0))
            {
                _dateTimeRange.Initialize(start, endTime);

                _rangeTimeRadioButton.Enabled = true;
            }
            else
                _rangeTimeRadioButton.Enabled = false;
        }

        /// <summary>
        /// Both editors fill the same panel, so only the one matching the checked button is shown;
        /// with "all" checked both are hidden. Suspending layout applies both visibility changes in
        /// one pass.
        /// </summary>
        private void SetVisibleUI()
        {
            SuspendLayout();
            _numericRange.Visible = _rangeIndexRadioButton.Checked;
            _dateTimeRange.Visible = _rangeTimeRadioButton.Checked;
            ResumeLayout(false);
            PerformLayout();
        }

        private void AllRadioButtonOnCheckedChanged(object sender, EventArgs e)
        {
            SetVisibleUI();
        }

        /// <summary>
        /// The button's DialogResult is OK. If no radio button is checked, Result keeps its earlier
        /// value.
        /// </summary>
        private void ApplyButtonOnClick(object sender, EventArgs e)
        {
            if (_allRadioButton.Checked)
                Result = new AllFileProcessingMethod();
            if(_rangeIndexRadioButton.Checked)
                Result = new IndexRangeFileProcessingMethod(new IntRange(_numericRange.StartNumber, _numericRange.EndNumber));
            if (_rangeTimeRadioButton.Checked)
                Result = new TimeRangeFileProcessingMethod(new Range<DateTime>(_dateTimeRange.StartDateTime, _dateTimeRange.EndDateTime));
            Close();
        }

        private void CancelButtonOnClick(object sender, EventArgs e)
        {
            Close();
        }

        private void RangeIndexRadioButtonOnCheckedChanged(object sender, EventArgs e)
        {
            SetVisibleUI();
        }
        private void RangeTimeRadioButtonOnCheckedChanged(object sender, EventArgs e)
        {
            SetVisibleUI();
        }
    }
}
