/*
 * Shows the filters held by a FilterManager in a grid, with an editor for the selected filter in a
 * right-hand column. Menu items add a filter of a chosen type, delete the selected filter, switch
 * all filters on or off, and save or load filter files. File dialogs open in the last used folder,
 * which is kept in settings. Selecting a row enables the move and delete buttons and rebuilds the
 * editor through SetFilter. The move buttons set _setFilterHandle first, so the next SelectionSet
 * call clears the flag instead of rebuilding. The editor column's width comes from AutoHide,
 * WidthSettingPanel and dragging on the narrow button strip.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.Components;
using SyraVik.Workshop.Components.Filters;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Views
{
    public class FilterControlView : UserControl
    {
        #region Поля

        /// <summary>
        /// Holds the filter list. The same instance is handed to the grid component in Init, so
        /// both work on one list.
        /// </summary>
        private readonly FilterManager _filterManager;
        /// <summary>
        /// One-shot flag set by the move buttons; FilterDataGridViewComponentOnSelectionSet resets
        /// it and skips SetFilter that one time.
        /// </summary>
        private bool _setFilterHandle;

        /// <summary>
        /// Width in pixels of the editor column when it is shown; it starts equal to the 200-pixel
        /// absolute column set in InitializeComponent.
        /// </summary>
        private int _widthSettingPanel = 200;
        /// <summary>
        /// When true, the editor column is collapsed to 0 and is collapsed again whenever the
        /// selection is reset.
        /// </summary>
        private bool _autoHide = false;
        /// <summary>
        /// Set on mouse down over the button strip and consumed on mouse up to resize the editor
        /// column.
        /// </summary>
        private bool _move = false;

        private ToolStripButton _enableToolStripButton;
        private ToolStripMenuItem _addFilterToolStripMenuItem;
        private ToolStripButton _updateToolStripButton;
        private ToolStripButton _deleteFilterToolStripButton;
        private ToolStripButton _saveToolStripButton;
        private ToolStripButton _loadToolStripButton;

        /// <summary>
        /// Current editor. SetFilter replaces it for each filter type and SelectionReset disposes
        /// it. Init gives it a first instance so it is not null before any selection.
        /// </summary>
        private FilterSettingBaseComponent _filterSettingBaseComponent;
        private FilterDataGridViewComponent _filterDataGridViewComponent;

        private IContainer components = null;
        private MenuStrip ControlMenuStrip;
        private TableLayoutPanel tableLayoutPanel1;
        private TableLayoutPanel FilterTableLayoutPanel;
        private Panel SettingsPanel;
        private TableLayoutPanel IntermediateTableLayoutPanel;
        private Button DropButton;
        private Button RiseTopButton;
        private Button RiseButton;
        private Button DropDownButton;
        private Button AutoHideButton;
        /// <summary>
        /// Designer-placed editor; it leaves SettingsPanel the first time SetFilter clears the
        /// panel.
        /// </summary>
        private FilterSettingsComponent filterSettingsComponent1;

        #endregion

        #region Свойства
        
        /// <summary>
        /// The setter does nothing if the value is unchanged; otherwise it swaps the pin icon and
        /// sets column 1 to 0 or to WidthSettingPanel.
        /// </summary>
        public bool AutoHide
        {
            get => _autoHide;
            set
            {
                if (_autoHide == value)
                    return;

                _autoHide = value;

                // Обновление иконки
                AutoHideButton.BackgroundImage = _autoHide ? Resources.UnpushPin16x16 : Resources.PushPin16x16;

                tableLayoutPanel1.ColumnStyles[1].Width = _autoHide ? 0 : _widthSettingPanel;
            }
        }

        /// <summary>
        /// The setter applies the new width at once, even when AutoHide is on, so it also reopens a
        /// collapsed column.
        /// </summary>
        public int WidthSettingPanel
        {
            get => _widthSettingPanel;
            set
            {
                if (_widthSettingPanel == value)
                    return;

                _widthSettingPanel = value;

                tableLayoutPanel1.ColumnStyles[1].Width = _widthSettingPanel;
            }
        }

        #endregion

        #region Конструктор

        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="filterManager"></param>
        public FilterControlView(FilterManager filterManager)
        {
            // Must run first, because Init and InitUI use designer controls such as
            // ControlMenuStrip and FilterTableLayoutPanel.
            InitializeComponent();

            _filterManager = filterManager;

            // Init needs _filterManager, so the field is assigned before it. InitEvents subscribes
            // to items made by Init and InitUIMenu, so it runs last.
            Init();
            InitUI();
            InitEvents();
        }

        #endregion

        #region Методы

        /// <summary>
        /// Takes the shared dialog keyed by Resources.ExtensionFilter. On OK, loads the file
        /// through the manager and saves the file's folder as the next start folder; on cancel,
        /// settings stay unchanged.
        /// </summary>
        public void Load()
        {
            using (var openFileDialog =
                OpenFileDialogManager.OpenFileDialogs[Resources.ExtensionFilter])
            {
                openFileDialog.InitialDirectory = Settings.Default.FilterPath;
                if (openFileDialog.ShowDialog() != DialogResult.OK)
                    return;

                _filterManager.Load(openFileDialog.FileName, true);

                Settings.Default.FilterPath = new System.IO.FileInfo(openFileDialog.FileName).DirectoryName;
                Settings.Default.Save();
            }
        }

        /// <summary>
        /// Same flow as Load, but writes through _filterManager.Save with null as the second
        /// argument.
        /// </summary>
        public void Save()
        {
            using (var saveFileDialog =
                SaveFileDialogManager.SaveFileDialogs[Resources.ExtensionFilter])
            {
                saveFileDialog.InitialDirectory = Settings.Default.FilterPath;
                if (saveFileDialog.ShowDialog() != DialogResult.OK)
                    return;

                _filterManager.Save(saveFileDialog.FileName, null);

                Settings.Default.FilterPath = new System.IO.FileInfo(saveFileDialog.FileName).DirectoryName;
                Settings.Default.Save();
            }
        }

        private void Init()
        {
            _filterSettingBaseComponent = new FilterSettingBaseComponent()
            {
                Name = "FilterSettingComponent"
            };

            _filterDataGridViewComponent = new FilterDataGridViewComponent(_filterManager)
            {
                Dock = DockStyle.Fill,
                Name = "FilterListViewComponent",
                Margin = new Padding(1)
            };
        }

        /// <summary>
        /// Builds the menu items and adds them to ControlMenuStrip in display order. The drop-down
        /// texts must match the case labels in AddFilterToolStripMenuItemOnDropDownItemClicked
        /// exactly, because that handler dispatches on the text. Delete starts disabled and is
        /// enabled only by a row selection.
        /// </summary>
        private void InitUIMenu()
        {
            // Контроль фильтров
            _enableToolStripButton = new ToolStripButton
            {
                CheckOnClick = true,
                DisplayStyle = ToolStripItemDisplayStyle.Image,
                Image = Resources.Checked16x16,
                ImageTransparentColor = Color.Transparent,
                Name = "EnableToolStripButton",
                Size = new Size(16, 16),
                Text = "Включить фильтры"
            };

            // Добавление типа фильтра
            _addFilterToolStripMenuItem = new ToolStripMenuItem
            {
                DropDownItems =
                {
                    "Общий (GEN)",
                    "Системный (SYS)",
                    "Приложение (APP)",
                    "Загрузочный (Boot)",
                    "Объектный (OBJ)",
                    "Информационный (Info)",
                    "Файловый (File)"
                },
                Height = 16,
                Name = "AddFilterToolStripMenuItem",
                Text = "Добавить фильтр"
            };

            // Удалить фильтр
            _deleteFilterToolStripButton = new ToolStripButton
            {
                DisplayStyle = ToolStripItemDisplayStyle.Image,
                Enabled = false,
                Image = Resources.Close16x16,
                ImageTransparentColor = Color.Transparent,
                Name = "DeleteFilterToolStripButton",
                Size = new Size(16, 16),
                Text = "Удалить"
            };

            // Обновление
            _updateToolStripButton = new ToolStripButton
            {
                Height = 16,
                Name = "UpdateToolStripButton",
                Text = "Обновить"
            };

            // Сохранение фильтров
            _saveToolStripButton = new ToolStripButton
            {
                DisplayStyle = ToolStripItemDisplayStyle.Image,
                Image = Resources.Upload16x16,
                ImageTransparentColor = Color.Transparent,
                Name = "SaveToolStripButton",
                Size = new Size(16, 16),
                Text = "Сохранить фильтры"
            };

            // Загрузка фильтров
            _loadToolStripButton = new ToolStripButton
            {
                DisplayStyle = ToolStripItemDisplayStyle.Image,
                Image = Resources.Download16x16,
                ImageTransparentColor = Color.Transparent,
                Name = "LoadToolStripButton",
                Size = new Size(16, 16),
                Text = "Загрузить фильтры"
            };

            // Меню
            ControlMenuStrip.Items.AddRange(new ToolStripItem[]
            {
                _enableToolStripButton,
                _addFilterToolStripMenuItem,
                _deleteFilterToolStripButton,
                new ToolStripSeparator(),
                _updateToolStripButton,
                new ToolStripSeparator(),
                _saveToolStripButton,
                _loadToolStripButton
            });
        }

        /// <summary>
        /// Puts the grid in column 0 of FilterTableLayoutPanel; column 1 already holds the 16-pixel
        /// button strip.
        /// </summary>
        private void InitUI()
        {
            InitUIMenu();

            DoubleBuffered = true;

            FilterTableLayoutPanel.Controls.Add(_filterDataGridViewComponent, 0, 0);

            // This is Control.Update, which only repaints invalidated areas; it does not reload
            // filter data.
            Update();
        }

        private void InitEvents()
        {
            // Обработка добавления фильтра
            _addFilterToolStripMenuItem.DropDownItemClicked +=
                AddFilterToolStripMenuItemOnDropDownItemClicked;

            // Обработка удаления фильтра
            _deleteFilterToolStripButton.Click += DeleteFilterToolStripButtonOnClick;

            // Включить/отключить контроль фильтров
            _enableToolStripButton.Click += EnableToolStripButtonOnClick;

            // Обновить состояние промежуточного массива фильтров
            _updateToolStripButton.Click += UpdateToolStripButtonOnClick;

            // Сохранить фильтры
            _saveToolStripButton.Click += SaveToolStripButtonOnClick;

            // Загрузить фильтры
            _loadToolStripButton.Click += LoadToolStripButtonOnClick;

            // Обработка события смены типа фильтра
            _filterManager.SelectedFilterTypeChanged += SetFilter;

            // Обработка события обновления интерфейса
            _filterDataGridViewComponent.SelectionSet += FilterDataGridViewComponentOnSelectionSet;
            _filterDataGridViewComponent.SelectionReset += FilterDataGridViewComponentOnSelectionReset;
        }

        /// <summary>
        /// Runs on a row selection and on the manager's SelectedFilterTypeChanged. It clears the
        /// panel, reads the filter at the grid's selected index, creates the editor class for that
        /// filter's Type, and shows it. Layout is suspended throughout, so the swap is laid out
        /// once.
        /// </summary>
        private void SetFilter()
        {
            SuspendLayout();

            if (SettingsPanel.Controls.Count > 0)
                SettingsPanel.Controls.Clear();

            // Expects RowSelectedIndex to be a valid index into the manager.
            var filter = _filterManager[_filterDataGridViewComponent.RowSelectedIndex];

            switch (filter.Type)
            {
                case EFilterType.General:
                    _filterSettingBaseComponent = new GeneralFilterSettingComponent();
                    break;
                case EFilterType.System:
                    _filterSettingBaseComponent = new SystemFilterSettingComponent();
                    break;
                case EFilterType.Application:
                    _filterSettingBaseComponent = new ApplicationFilterSettingComponent();
                    break;
                case EFilterType.Boot:
                    _filterSettingBaseComponent = new BootFilterSettingComponent();
                    break;
                case EFilterType.Object:
                    _filterSettingBaseComponent = new ObjectFilterSettingComponent();
                    break;
                case EFilterType.Info:
                    _filterSettingBaseComponent = new InfoFilterSettingComponent();
                    break;
                case EFilterType.File:
                    _filterSettingBaseComponent = new FileFilterSettingComponent();
                    break;
                default:
                    break;
            }

            // Замена
            SettingsPanel.Controls.Add(_filterSettingBaseComponent);
            // The filter is assigned after the editor has been added to SettingsPanel.
            _filterSettingBaseComponent.Filter = filter;
            SettingsPanel.Visible = true;

            // Обновление
            ResumeLayout(false);
            // ResumeLayout(false) skips the layout pass; this call then lays out everything once.
            PerformLayout();
        }

        #endregion

        #region Обработчики

        #region Меню

        /// <summary>
        /// Closes the drop-down first, then maps the clicked item's text to an EFilterType. For
        /// example, "Системный (SYS)" calls AddFilter(EFilterType.System); text with no match adds
        /// nothing.
        /// </summary>
        private void AddFilterToolStripMenuItemOnDropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            _addFilterToolStripMenuItem.DropDown.Close();

            switch (e.ClickedItem.Text)
            {
                case "Общий (GEN)":
                    _filterManager.AddFilter(EFilterType.General);
                    break;
                case "Системный (SYS)":
                    _filterManager.AddFilter(EFilterType.System);
                    break;
                case "Приложение (APP)":
                    _filterManager.AddFilter(EFilterType.Application);
                    break;
                case "Загрузочный (Boot)":
                    _filterManager.AddFilter(EFilterType.Boot);
                    break;
                case "Объектный (OBJ)":
                    _filterManager.AddFilter(EFilterType.Object);
                    break;
                case "Информационный (Info)":
                    _filterManager.AddFilter(EFilterType.Info);
                    break;
                case "Файловый (File)":
                    _filterManager.AddFilter(EFilterType.File);
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Removes the filter at the grid's selected index; the button is enabled only when that
        /// index is not -1.
        /// </summary>
        private void DeleteFilterToolStripButtonOnClick(object sender, EventArgs e)
        {
            _filterManager.RemoveFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
        }

        /// <summary>
        /// With CheckOnClick, ToolStripButton toggles Checked before raising Click, so Checked
        /// already holds the new state here.
        /// </summary>
        private void EnableToolStripButtonOnClick(object sender, EventArgs e)
        {
            if (_enableToolStripButton.Checked)
                _filterManager.EnableAll();
            else
                _filterManager.DisableAll();
        }

        private void SaveToolStripButtonOnClick(object sender, EventArgs e)
        {
            Save();
        }

        private void LoadToolStripButtonOnClick(object sender, EventArgs e)
        {
            Load();
        }

        private void UpdateToolStripButtonOnClick(object sender, EventArgs e)
        {
        }

        #endregion

        #region Обработчик управляющих кнопок

        /// <summary>
        /// Disables every button first, then enables each one from the selected index. With 5
        /// filters and index 0, delete and the two down buttons are enabled. With index 4, delete
        /// and the two up buttons are enabled. With one filter at index 0, only delete is enabled.
        /// </summary>
        private void FilterDataGridViewComponentOnSelectionSet()
        {
            RiseButton.Enabled = false;
            RiseTopButton.Enabled = false;
            DropButton.Enabled = false;
            DropDownButton.Enabled = false;
            _deleteFilterToolStripButton.Enabled = false;

            // Обновление контрола фильтров и включение нужных кнопок
            // Обновление кнопки удаления фильтров
            if (_filterDataGridViewComponent.RowSelectedIndex != -1)
            {
                _deleteFilterToolStripButton.Enabled = true;
            }

            // Обновление кнопок "вверх" и "в самый верх"
            if (_filterDataGridViewComponent.RowSelectedIndex > 0)
            {
                RiseButton.Enabled = true;
                RiseTopButton.Enabled = true;
            }

            // Обновление кнопок "вниз" и "в самый низ"
            if (_filterDataGridViewComponent.RowSelectedIndex <
                _filterManager.Filters.Count() - 1)
            {
                DropButton.Enabled = true;
                DropDownButton.Enabled = true;
            }

            // Установка дочернего управляющего элемента
            if (_setFilterHandle)
            {
                _setFilterHandle = false;
            }
            else
            {
                SetFilter();
                // Reopens the editor column after a rebuild, even when AutoHide is on.
                tableLayoutPanel1.ColumnStyles[1].Width = WidthSettingPanel;
            }
        }

        /// <summary>
        /// Collapses the column only when AutoHide is set and hides the panel either way. It
        /// disposes the current editor, which also takes it off SettingsPanel, and disables every
        /// move and delete button.
        /// </summary>
        private void FilterDataGridViewComponentOnSelectionReset()
        {
            if (AutoHide)
                tableLayoutPanel1.ColumnStyles[1].Width = 0;
            SettingsPanel.Visible = false;
            _filterSettingBaseComponent.Dispose();
            _deleteFilterToolStripButton.Enabled = false;
            RiseButton.Enabled = false;
            RiseTopButton.Enabled = false;
            DropButton.Enabled = false;
            DropDownButton.Enabled = false;
        }

        private void AutoHideButton_Click(object sender, EventArgs e)
        {
            AutoHide = !AutoHide;
        }

        /// <summary>
        /// Moves the selected filter down one place, then selects the next row so the selection
        /// follows it. The flag set first stops that selection from rebuilding the editor.
        /// </summary>
        private void DropButton_Click(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.DropFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectNext();
        }

        /// <summary>
        /// Moves the selected filter to the bottom and selects the last row, with the same flag
        /// handling as DropButton_Click.
        /// </summary>
        private void DropDownButton_Click(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.DropDownFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectLast();
        }

        private void IntermediateTableLayoutPanelMouseDown(object sender, MouseEventArgs e)
        {
            _move = true;
        }

        /// <summary>
        /// e.X is relative to the strip, whose centre is Width / 2; a WinForms control keeps mouse
        /// capture after MouseDown, so the release point can lie outside it. With a 16-pixel strip
        /// and width 200, releasing at X = -40 gives 200 - (-40 - 8) = 248. Releasing at X = 30
        /// gives 200 - 22 = 178.
        /// </summary>
        private void IntermediateTableLayoutPanelMouseUp(object sender, MouseEventArgs e)
        {
            if (_move)
                WidthSettingPanel -= e.X - IntermediateTableLayoutPanel.Width / 2;
            _move = false;
        }

        /// <summary>
        /// Moves the selected filter to the top and selects the first row, with the same flag
        /// handling as DropButton_Click.
        /// </summary>
        private void RiseTopButton_Click(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.RiseTopFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectFirst();
        }

        /// <summary>
        /// Moves the selected filter up one place and selects the previous row, with the same flag
        /// handling as DropButton_Click.
        /// </summary>
        private void RiseButton_Click(object sender, EventArgs e)
        {
            _setFilterHandle = true;
            _filterManager.RiseFilterAt(_filterDataGridViewComponent.RowSelectedIndex);
            _filterDataGridViewComponent.SelectPrevious();
        }

        #endregion

        #endregion

        #region Разметка

        /// <summary>
        /// Child controls are in Controls, so base.Dispose disposes them; components holds only
        /// non-visual components.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. tableLayoutPanel1 has a filling column 0 for the grid side and an
        /// absolute column 1 for SettingsPanel. ColumnStyles[1] is the column that AutoHide,
        /// WidthSettingPanel and the selection handlers resize. The 16-pixel strip has seven rows:
        /// AutoHideButton at row 0, a 50% spacer, the four arrow buttons at rows 2 to 5, and
        /// another 50% spacer, which centres the arrows vertically. Each button sets Cursors.Arrow
        /// to override the strip's SizeWE resize cursor.
        /// </summary>
        private void InitializeComponent()
        {
            ControlMenuStrip = new MenuStrip();
            tableLayoutPanel1 = new TableLayoutPanel();
            SettingsPanel = new Panel();
            FilterTableLayoutPanel = new TableLayoutPanel();
            IntermediateTableLayoutPanel = new TableLayoutPanel();
            DropButton = new Button();
            RiseTopButton = new Button();
            RiseButton = new Button();
            DropDownButton = new Button();
            AutoHideButton = new Button();
            filterSettingsComponent1 = new FilterSettingsComponent();
            tableLayoutPanel1.SuspendLayout();
            SettingsPanel.SuspendLayout();
            FilterTableLayoutPanel.SuspendLayout();
            IntermediateTableLayoutPanel.SuspendLayout();
            SuspendLayout();

            // ControlMenuStrip
            ControlMenuStrip.Font = new Font("Consolas", 7.8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
            ControlMenuStrip.GripMargin = new Padding(0);
            ControlMenuStrip.ImageScalingSize = new Size(20, 20);
            ControlMenuStrip.Location = new Point(0, 0);
            ControlMenuStrip.Name = "ControlMenuStrip";
            ControlMenuStrip.Padding = new Padding(4, 0, 4, 0);
            ControlMenuStrip.ShowItemToolTips = true;
            ControlMenuStrip.Size = new Size(903, 24);
            ControlMenuStrip.TabIndex = 2;
            ControlMenuStrip.Text = "Меню контроля фильтров";

            // tableLayoutPanel1
            tableLayoutPanel1.ColumnCount = 2;
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 200F));
            tableLayoutPanel1.Controls.Add(SettingsPanel, 1, 0);
            tableLayoutPanel1.Controls.Add(FilterTableLayoutPanel, 0, 0);
            tableLayoutPanel1.Dock = DockStyle.Fill;
            tableLayoutPanel1.Location = new Point(0, 24);
            tableLayoutPanel1.Margin = new Padding(0);
            tableLayoutPanel1.Name = "tableLayoutPanel1";
            tableLayoutPanel1.RowCount = 1;
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            tableLayoutPanel1.Size = new Size(903, 520);
            tableLayoutPanel1.TabIndex = 3;

            // SettingsPanel
            SettingsPanel.BorderStyle = BorderStyle.FixedSingle;
            SettingsPanel.Controls.Add(filterSettingsComponent1);
            SettingsPanel.Dock = DockStyle.Fill;
            SettingsPanel.Location = new Point(703, 3);
            SettingsPanel.Margin = new Padding(0, 3, 3, 3);
            SettingsPanel.Name = "SettingsPanel";
            SettingsPanel.Padding = new Padding(3);
            SettingsPanel.Size = new Size(197, 514);
            SettingsPanel.TabIndex = 2;

            // FilterTableLayoutPanel
            FilterTableLayoutPanel.AutoSize = true;
            FilterTableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            FilterTableLayoutPanel.ColumnCount = 2;
            FilterTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            FilterTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 16F));
            FilterTableLayoutPanel.Controls.Add(IntermediateTableLayoutPanel, 1, 0);
            FilterTableLayoutPanel.Dock = DockStyle.Fill;
            FilterTableLayoutPanel.Location = new Point(2, 2);
            FilterTableLayoutPanel.Margin = new Padding(2);
            FilterTableLayoutPanel.Name = "FilterTableLayoutPanel";
            FilterTableLayoutPanel.RowCount = 1;
            FilterTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            FilterTableLayoutPanel.Size = new Size(699, 516);
            FilterTableLayoutPanel.TabIndex = 1;

            // IntermediateTableLayoutPanel
            IntermediateTableLayoutPanel.AllowDrop = true;
            IntermediateTableLayoutPanel.AutoSize = true;
            IntermediateTableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            IntermediateTableLayoutPanel.ColumnCount = 1;
            IntermediateTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            IntermediateTableLayoutPanel.Controls.Add(DropButton, 0, 4);
            IntermediateTableLayoutPanel.Controls.Add(RiseTopButton, 0, 2);
            IntermediateTableLayoutPanel.Controls.Add(RiseButton, 0, 3);
            IntermediateTableLayoutPanel.Controls.Add(DropDownButton, 0, 5);
            IntermediateTableLayoutPanel.Controls.Add(AutoHideButton, 0, 0);
            IntermediateTableLayoutPanel.Cursor = Cursors.SizeWE;
            IntermediateTableLayoutPanel.Dock = DockStyle.Fill;
            IntermediateTableLayoutPanel.Location = new Point(683, 0);
            IntermediateTableLayoutPanel.Margin = new Padding(0);
            IntermediateTableLayoutPanel.Name = "IntermediateTableLayoutPanel";
            IntermediateTableLayoutPanel.RowCount = 7;
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 18F));
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 18F));
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 18F));
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 18F));
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 18F));
            IntermediateTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            IntermediateTableLayoutPanel.Size = new Size(16, 516);
            IntermediateTableLayoutPanel.TabIndex = 0;
            IntermediateTableLayoutPanel.MouseDown += IntermediateTableLayoutPanelMouseDown;
            IntermediateTableLayoutPanel.MouseUp += IntermediateTableLayoutPanelMouseUp;

            // DropButton
            DropButton.AutoSize = true;
            DropButton.BackColor = Color.Transparent;
            DropButton.BackgroundImage = Resources.DownArrow16x16;
            DropButton.BackgroundImageLayout = ImageLayout.Stretch;
            DropButton.Cursor = Cursors.Arrow;
            DropButton.Dock = DockStyle.Fill;
            DropButton.Enabled = false;
            DropButton.Location = new Point(0, 267);
            DropButton.Margin = new Padding(0);
            DropButton.Name = "DropButton";
            DropButton.Size = new Size(16, 18);
            DropButton.TabIndex = 0;
            DropButton.UseVisualStyleBackColor = false;
            DropButton.Click += DropButton_Click;

            // RiseTopButton
            RiseTopButton.AutoSize = true;
            RiseTopButton.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            RiseTopButton.BackColor = Color.Transparent;
            RiseTopButton.BackgroundImage = Resources.TwoUpArrow16x16;
            RiseTopButton.BackgroundImageLayout = ImageLayout.Stretch;
            RiseTopButton.Cursor = Cursors.Arrow;
            RiseTopButton.Dock = DockStyle.Fill;
            RiseTopButton.Enabled = false;
            RiseTopButton.Location = new Point(0, 231);
            RiseTopButton.Margin = new Padding(0);
            RiseTopButton.Name = "RiseTopButton";
            RiseTopButton.Size = new Size(16, 18);
            RiseTopButton.TabIndex = 1;
            RiseTopButton.UseVisualStyleBackColor = false;
            RiseTopButton.Click += RiseTopButton_Click;

            // RiseButton
            RiseButton.AutoSize = true;
            RiseButton.BackColor = Color.Transparent;
            RiseButton.BackgroundImage = Resources.UpArrow16x16;
            RiseButton.BackgroundImageLayout = ImageLayout.Stretch;
            RiseButton.Cursor = Cursors.Arrow;
            RiseButton.Dock = DockStyle.Fill;
            RiseButton.Enabled = false;
            RiseButton.Location = new Point(0, 249);
            RiseButton.Margin = new Padding(0);
            RiseButton.Name = "RiseButton";
            RiseButton.Size = new Size(16, 18);
            RiseButton.TabIndex = 2;
            RiseButton.UseVisualStyleBackColor = false;
            RiseButton.Click += RiseButton_Click;

            // DropDownButton
            DropDownButton.AutoSize = true;
            DropDownButton.BackColor = Color.Transparent;
            DropDownButton.BackgroundImage = Resources.TwoDownArrow16x16;
            DropDownButton.BackgroundImageLayout = ImageLayout.Stretch;
            DropDownButton.Cursor = Cursors.Arrow;
            DropDownButton.Dock = DockStyle.Fill;
            DropDownButton.Enabled = false;
            DropDownButton.Location = new Point(0, 285);
            DropDownButton.Margin = new Padding(0);
            DropDownButton.Name = "DropDownButton";
            DropDownButton.Size = new Size(16, 18);
            DropDownButton.TabIndex = 3;
            DropDownButton.UseVisualStyleBackColor = false;
            DropDownButton.Click += DropDownButton_Click;

            // AutoHideButton
            AutoHideButton.BackColor = Color.Transparent;
            AutoHideButton.BackgroundImage = Resources.PushPin16x16;
            AutoHideButton.BackgroundImageLayout = ImageLayout.Stretch;
            AutoHideButton.Cursor = Cursors.Arrow;
            AutoHideButton.Dock = DockStyle.Fill;
            AutoHideButton.Location = new Point(0, 0);
            AutoHideButton.Margin = new Padding(0);
            AutoHideButton.Name = "AutoHideButton";
            AutoHideButton.Size = new Size(16, 18);
            AutoHideButton.TabIndex = 4;
            AutoHideButton.UseVisualStyleBackColor = false;
            AutoHideButton.Click += AutoHideButton_Click;

            // filterSettingsComponent1
            filterSettingsComponent1.Dock = DockStyle.Fill;
            filterSettingsComponent1.Filter = null;
            filterSettingsComponent1.Location = new Point(3, 3);
            filterSettingsComponent1.Name = "filterSettingsComponent1";
            filterSettingsComponent1.Size = new Size(189, 506);
            filterSettingsComponent1.TabIndex = 0;

            // FilterControlView
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(tableLayoutPanel1);
            Controls.Add(ControlMenuStrip);
            DoubleBuffered = true;
            Name = "FilterControlView";
            Size = new Size(903, 544);
            tableLayoutPanel1.ResumeLayout(false);
            tableLayoutPanel1.PerformLayout();
            SettingsPanel.ResumeLayout(false);
            FilterTableLayoutPanel.ResumeLayout(false);
            FilterTableLayoutPanel.PerformLayout();
            IntermediateTableLayoutPanel.ResumeLayout(false);
            IntermediateTableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion
    }
}
