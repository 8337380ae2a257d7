using System;
using System.Windows.Forms;

using SyraVik.Workshop.Components;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Views
{
    public partial class FilterView : UserControl
    {
        public bool AutoHideSettingsPanel
        {
            get => _autoHideSettingsPanel;
            set
            {
                if (_autoHideSettingsPanel == value)
                {
                    return;
                }
                _autoHideSettingsPanel = value;
                AutoHideButton.BackgroundImage = _autoHideSettingsPanel ? Resources.UnpushPin16x16 : Resources.PushPin16x16;
            }
        }

        public FilterView()
            => InitializeComponent();

        public FilterView(FilterManager filterManager) 
            : this()
            => Initialize(filterManager);

        public void Initialize(FilterManager filterManager)
        {
            if (_isInitialized)
            {
                return;
            }

            _filterManager = filterManager;
            _isInitialized = true;
        }

        private void AutoHideSettingsPanelButtonOnClick(object sender, EventArgs e) 
            => AutoHideSettingsPanel = !AutoHideSettingsPanel;

        private void DropButtonOnClick(object sender, EventArgs e)
        {
            _filterManager.DropFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectNext();
        }

        private void DropDownButtonOnClick(object sender, EventArgs e)
        {
            _filterManager.DropDownFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectLast();
        }

        private void IntermediateTableLayoutPanelMouseDown(object sender, MouseEventArgs e) { }

        private void IntermediateTableLayoutPanelMouseUp(object sender, MouseEventArgs e) { }

        private void RiseTopButtonOnClick(object sender, EventArgs e)
        {
            _filterManager.RiseTopFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectFirst();
        }

        private void RiseButtonOnClick(object sender, EventArgs e)
        {
            _filterManager.RiseFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectPrevious();
        }
    }
}
