/*
 * A user control that lists filters in a grid on the left, edits the selected one in a settings
 * panel on the right, and lets the user add, delete, enable or disable, reorder, save and load
 * filters through a FilterManager. Initialize, either called directly or through the manager
 * constructor, must run before any toolbar or button action, because every handler goes through
 * _filterManager. Grid selection events drive the rest: SelectionSet enables the move and delete
 * buttons according to row position and loads the selected filter into the settings component,
 * while SelectionReset disables them and hides that component. The settings panel is column 2 of
 * the separator layout, and its percent width is remembered in _percentWidthFilterSettingsPanel so
 * that collapsing it to zero can later be undone.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.Components.Filters;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Views
{
    public partial class FilterViewTest : UserControl
    {
        private bool            _autoHideSettingsPanel;
        private Managers.FilterManager _filterManager;
        private bool            _isInitialized;
        /// <summary>
        /// Set by each reorder button just before it moves a filter and changes the selection; the
        /// next SelectionSet clears it and skips reloading the settings panel.
        /// </summary>
        private bool            _setFilterHandle;
        /// <summary>
        /// Last nonzero percent width of the settings column, restored when the panel is shown
        /// again or auto-hide is turned off.
        /// </summary>
        private float           _percentWidthFilterSettingsPanel = 40.0f;

        public bool AutoHideSettingsPanel
        {
            get                   => _autoHideSettingsPanel;
            set
            {
                // Returning early on an unchanged value keeps the icon and the column width
                // untouched.
                if (_autoHideSettingsPanel == value) return;
                _autoHideSettingsPanel                                   = value;
                _autoHideSettingsPanelButton.BackgroundImage             = value ? Resources.UnpushPin16x16 : Resources.PushPin16x16;
                // Turning auto-hide on collapses the settings column at once; turning it off
                // restores the remembered width.
                _tableLayoutPanelWithSeparator.ColumnStyles[2].Width = value
                    ? 0.0f
                    : _percentWidthFilterSettingsPanel;
            }
        }
        
        /// <summary>
        /// Builds only the controls; Initialize still has to be called before the toolbar is used.
        /// </summary>
        public         FilterViewTest() => InitializeComponent();

        public FilterViewTest(Managers.FilterManager filterManager) : this() => Initialize(filterManager);

        public void Initialize(Managers.FilterManager filterManager)
        {
            // Initialize runs once; a later call, even with a different manager, is ignored.
            if (_isInitialized) return;
            _filterManager = filterManager;
            _filterDataGridView.Initialize(_filterManager);

            InitializeEvents();
            _isInitialized = true;
        }

        private void HideSettingsPanel()
        {
            // The width is saved only when it is nonzero, so an already collapsed column never
            // overwrites the remembered width with 0.
            if (Math.Abs(_tableLayoutPanelWithSeparator.ColumnStyles[2].Width) > float.Epsilon)
                _percentWidthFilterSettingsPanel = _tableLayoutPanelWithSeparator.ColumnStyles[2].Width;
            // Without auto-hide the column keeps its width, and only the settings component is
            // hidden by the caller.
            if (AutoHideSettingsPanel) _tableLayoutPanelWithSeparator.ColumnStyles[2].Width = 0.0f;
        }

        private void InitializeEvents()
        {
            _filterDataGridView.SelectionReset += FilterDataGridViewComponentOnSelectionReset;
            _filterDataGridView.SelectionSet   += FilterDataGridViewComponentOnSelectionSet;
        }

        private void OpenFilterLoadDialog(bool replace = true)
        {
            (var result, string path) = OpenFileDialogManager.Open(Resources.ExtensionFilter);
            // Nothing is loaded if the dialog is cancelled; replace defaults to true and is passed
            // through to the manager.
            if (result) _filterManager.Load(path, replace);
        }

        private void OpenFilterSaveDialog(List<Filter> filters = null)
        {
            (var result, string path) = SaveFileDialogManager.Open(Resources.ExtensionFilter);
            // A null filter list is passed to the manager unchanged.
            if (result) _filterManager.Save(path, filters);
        }

        private void ShowSettingsPanel()
        {
            if (Math.Abs(_tableLayoutPanelWithSeparator.ColumnStyles[2].Width - _percentWidthFilterSettingsPanel) < float.Epsilon) return;
            // A wider column is kept and becomes the new remembered width, while a narrower or
            // collapsed one is reset. For example, with 40 saved, a current width of 55 is kept
            // and saved, and a current width of 0 is set to 40.
            if (_tableLayoutPanelWithSeparator.ColumnStyles[2].Width > _percentWidthFilterSettingsPanel)
                _percentWidthFilterSettingsPanel = _tableLayoutPanelWithSeparator.ColumnStyles[2].Width;
            _tableLayoutPanelWithSeparator.ColumnStyles[2].Width = _percentWidthFilterSettingsPanel;
        }

        private void SetFilter()
        {
            SuspendLayout();
            // The selected row index is used as the repository key.
            _filterSettingsComponent.Filter = _filterManager.Repository.GetByKey(_filterDataGridView.RowSelectedIndex);
            _filterSettingsComponent.Visible = true;
            ResumeLayout(false);
            PerformLayout();
        }

        #region UI Events

        /// <summary>
        /// Closes the drop-down after any item is clicked; each item's own Click handler creates
        /// the filter.
        /// </summary>
        private void AddFilterDropDownButtonOnDropDownItemClicked(object sender, ToolStripItemClickedEventArgs e) =>
            _addFilterDropDownButton.DropDown.Close();

        private void ApplicationFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.Application);

        private void BootFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.Boot);

        private void DeleteFilterToolStripButtonOnClick(object sender, EventArgs e) =>
            _filterManager.Repository.Remove(_filterDataGridView.SelectedFilter);

        private void EnableFiltersToolStripButtonOnClick(object sender, EventArgs e)
        {
            // CheckOnClick flips Checked before Click runs, so Checked already holds the new
            // state, and the text names the opposite action.
            if (_enableFiltersToolStripButton.Checked)
            {
                _filterManager.Repository.EnableAll();
                _enableFiltersToolStripButton.Text = "Выключить фильтры";
            }
            else
            {
                _filterManager.Repository.DisableAll();
                _enableFiltersToolStripButton.Text = "Включить фильтры";
            }
        }

        private void FileFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.File);

        private void GeneralFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.General);

        private void InfoFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.Info);

        private void LoadFiltersToolStripButtonOnClick(object sender, EventArgs e) =>
            OpenFilterLoadDialog();

        private void MotorFilterToolStripButtonOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.Motor);

        private void ObjectFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.Object);

        private void SaveFiltersToolStripButtonOnClick(object sender, EventArgs e) =>
            OpenFilterSaveDialog();

        private void SystemFilterToolStripMenuItemOnClick(object sender, EventArgs e) =>
            _filterManager.CreateFilter(EFilterType.System);

        private void FilterDataGridViewComponentOnSelectionReset()
        {
            HideSettingsPanel();

            _deleteFilterToolStripButton.Enabled =
                _riseTopFilterButton.Enabled     =
                    _riseFilterButton.Enabled    =
                        _dropDownFilterButton.Enabled    =
                        _dropFilterButton.Enabled        = _filterSettingsComponent.Visible = false;
        }

        private void FilterDataGridViewComponentOnSelectionSet()
        {
            // All move buttons are reset first and then enabled by position. With 5 filters, index
            // 0 enables only the down buttons, index 4 only the up buttons, and index 2 all four.
            _dropDownFilterButton.Enabled =
                _dropFilterButton.Enabled = _riseFilterButton.Enabled = _riseTopFilterButton.Enabled = false;

            if (_filterDataGridView.RowSelectedIndex > 0) _riseFilterButton.Enabled                              = _riseTopFilterButton.Enabled = true;
            if (_filterDataGridView.RowSelectedIndex < _filterManager.Repository.Get().Count() - 1) _dropDownFilterButton.Enabled = _dropFilterButton.Enabled = true;

            // An index of -1 means no row is selected, so delete stays disabled.
            if (_filterDataGridView.RowSelectedIndex != -1) _deleteFilterToolStripButton.Enabled = true;

            // After a reorder, the flag suppresses reloading the filter and resizing the panel for
            // this one selection.
            if (_setFilterHandle)
            {
                _setFilterHandle = false;
                return;
            }

            SetFilter();
            ShowSettingsPanel();
        }

        private void AutoHideSettingsPanelButtonOnClick(object sender, EventArgs e) => AutoHideSettingsPanel = !AutoHideSettingsPanel;

        private void DropDownFilterButtonOnClick(object sender, EventArgs e)
        {
            // The flag is set before the move so that any SelectionSet raised by the new selection
            // finds it already set.
            _setFilterHandle = true;
            _filterManager.Repository.DropDownAt(_filterDataGridView.RowSelectedIndex);
            _filterDataGridView.SelectLast();
        }

        private void DropFilterButtonOnClick(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.Repository.DropAt(_filterDataGridView.RowSelectedIndex);
            _filterDataGridView.SelectNext();
        }

        private void RiseFilterButtonOnClick(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.Repository.RiseAt(_filterDataGridView.RowSelectedIndex);
            _filterDataGridView.SelectPrevious();
        }

        private void RiseTopFilterButtonOnClick(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.Repository.RiseTopAt(_filterDataGridView.RowSelectedIndex);
            _filterDataGridView.SelectFirst();
        }

        #endregion
    }
}
