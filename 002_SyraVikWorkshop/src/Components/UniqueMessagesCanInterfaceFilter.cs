/*
 * Hosts one Expander whose content is a GeneralFilterSettings editor built from the assigned
 * Filter. Setting a non-null Filter rebuilds the editor and collapses, then expands, the expander.
 * The panel's resize and the expander's ExpandedChanged both recompute the container height. The
 * expander's own resize copies its width to the editor.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Components.Filters;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components
{
    public class UniqueMessagesCanInterfaceFilter : Panel
    {
        private Filter _filter;

        public Filter Filter
        {
            get => _filter;
            set
            {
                // A null value is stored without touching the editor.
                _filter = value;
                if (_filter != null) SetUI();
            }
        }

        private Expander _generalFilterSettingsExpander;
        private GeneralFilterSettings _generalFilterSettings;

        public UniqueMessagesCanInterfaceFilter()
        {
            InitializeComponent();
            InitializeEvents();
        }
        private void CalculateHeightForExpanders()
        {
            // For example, with AdvisableClientHeight 300 and HeaderHeight 24, a 400-high panel
            // gets a 276 container and a 200-high panel gets 76.
            _generalFilterSettingsExpander.Container.Height = Height >= _generalFilterSettingsExpander.AdvisableClientHeight
                ? _generalFilterSettingsExpander.AdvisableClientHeight - _generalFilterSettingsExpander.HeaderHeight
                : Height / 2 - _generalFilterSettingsExpander.HeaderHeight;
        }
        
        private void InitializeEvents()
        {
            _generalFilterSettingsExpander.Resize += GeneralFilterSettingsExpanderOnResize;
            _generalFilterSettingsExpander.ExpandedChanged += GeneralFilterSettingsExpanderOnExpandedChanged;
        }

        private void SetUI()
        {
            _generalFilterSettings = new GeneralFilterSettings();
            _generalFilterSettings.Set(Filter);
            _generalFilterSettingsExpander.Content = _generalFilterSettings;
            _generalFilterSettingsExpander.IsExpanded = false;
            // Collapsing and then expanding means the last assignment is a change to expanded,
            // whatever the earlier state.
            _generalFilterSettingsExpander.IsExpanded = true;
            
            ResumeLayout(false);
            PerformLayout();
        }

        protected override void OnResize(EventArgs eventargs)
        {
            base.OnResize(eventargs);
            _generalFilterSettingsExpander.Width = Width;
            CalculateHeightForExpanders();
        }

        private void GeneralFilterSettingsExpanderOnExpandedChanged()
        {
            CalculateHeightForExpanders();
        }

        private void GeneralFilterSettingsExpanderOnResize(object sender, EventArgs e)
        {
            // Keeps the settings editor as wide as the expander.
            _generalFilterSettingsExpander.Content.Width = _generalFilterSettingsExpander.Width;
        }

        public void InitializeComponent()
        {
            _generalFilterSettingsExpander = new Expander();
            
            SuspendLayout();
            _generalFilterSettingsExpander.SuspendLayout();

            _generalFilterSettingsExpander.Anchor =
                AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            _generalFilterSettingsExpander.Header = "Базовые настройки фильтра";
            _generalFilterSettingsExpander.Location = new Point(0, 0);
            _generalFilterSettingsExpander.Name = "GeneralFilterSettingsExpander";
            _generalFilterSettingsExpander.Size = new Size(200, 100);
            _generalFilterSettingsExpander.TabStop = false;
            Dock = DockStyle.Fill;
            Name = "UniqueMessagesCanInterfaceFilterSettings";
            Controls.Add(_generalFilterSettingsExpander);
            _generalFilterSettingsExpander.ResumeLayout(false);
            _generalFilterSettingsExpander.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
