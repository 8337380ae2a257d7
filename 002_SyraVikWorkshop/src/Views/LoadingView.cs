using System;
using System.Drawing;
using System.Windows.Forms;
using CommonInfrastructure.Common.Progresses;

namespace SyraVik.Workshop.Views
{
    /// <summary>
    /// Cover shown over the log while a file loads: a caption and the percent of the project's
    /// progress, updated from whatever thread moves it.
    /// </summary>
    public class LoadingView : UserControl
    {
        private bool _isInitialized;
        private PercentProgress _progress;
        private Label _label;
        private ProgressBar _progressBar;

        public LoadingView() => InitializeComponent();

        public void Initialize(PercentProgress progress)
        {
            if (_isInitialized) return;
            _progress = progress;
            _progress.ValueChanged += ProgressOnChanged;
            _progress.ProgressSet += ProgressOnChanged;
            _isInitialized = true;
        }

        private void ProgressOnChanged()
        {
            if (!IsHandleCreated) return;
            BeginInvoke(new Action(() =>
            {
                var percent = (int) Math.Max(0, Math.Min(100, _progress.CurrentPercent));
                _progressBar.Value = percent;
                _label.Text = $"Загрузка... {percent}%";
            }));
        }

        private void InitializeComponent()
        {
            SuspendLayout();

            _label = new Label
            {
                AutoSize = false,
                Dock = DockStyle.Fill,
                ForeColor = Color.White,
                Name = "_label",
                Text = "Загрузка...",
                TextAlign = ContentAlignment.BottomCenter
            };
            _progressBar = new ProgressBar { Dock = DockStyle.Bottom, Height = 16, Name = "_progressBar" };

            Controls.Add(_label);
            Controls.Add(_progressBar);
            Name = "LoadingView";

            ResumeLayout(false);
        }
    }
}
