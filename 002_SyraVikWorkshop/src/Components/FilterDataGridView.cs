/*
 * A read-only grid that lists the filters held by a FilterManager's repository. Each row shows a
 * 1-based number, the enabled flag, the type name and the label, coloured by the filter's colour
 * and greyed when disabled. Initialize (or the manager constructor) must run before use. The
 * parameterless constructor leaves the manager unset and hooks no repository or menu events.
 * Repository events refill the grid. A row's index doubles as its repository key. A right-click
 * menu loads, reloads, saves all or saves the selected filters through file dialogs, remembering
 * the last folder in settings.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components
{
  public class FilterDataGridView : DataGridView<Filter>
  {
    private ContextMenuStrip _contextMenuStrip;
    private ToolStripMenuItem _loadToolStripMenuItem;
    private ToolStripMenuItem _rebootToolStripMenuItem;
    private ToolStripMenuItem _saveToolStripMenuItem;
    private ToolStripMenuItem _saveSelectedToolStripMenuItem;

    private Managers.FilterManager _manager;
    /// <summary>
    /// Makes Initialize one-shot, so events are never subscribed twice. Later calls with another
    /// manager are ignored.
    /// </summary>
    private bool _isInitialized;

    #region Init

    private void InitializeComponent()
    {
      SuspendLayout();

      _contextMenuStrip = new ContextMenuStrip();
      _loadToolStripMenuItem = new ToolStripMenuItem();
      _rebootToolStripMenuItem = new ToolStripMenuItem();
      _saveToolStripMenuItem = new ToolStripMenuItem();
      _saveSelectedToolStripMenuItem = new ToolStripMenuItem();

      // 
      // ContextMenuStrip
      // 
      _contextMenuStrip.AutoClose = true;
      _contextMenuStrip.AutoSize = true;

      // 
      // LoadToolStripMenuItem
      //
      _loadToolStripMenuItem.Text = "Добавить";
      _loadToolStripMenuItem.Image = Properties.Resources.Download16x16;

      // 
      // ToolStripMenuItemReboot
      //
      _rebootToolStripMenuItem.Text = "Перезагрузить";
      _rebootToolStripMenuItem.Image = Properties.Resources.Download16x16;

      // 
      // ToolStripMenuItemSave
      //
      _saveToolStripMenuItem.Text = "Сохранить";
      _saveToolStripMenuItem.Image = Properties.Resources.Upload16x16;

      // 
      // ToolStripMenuItemSaveSelected
      //
      _saveSelectedToolStripMenuItem.Text = "Сохранить выбранные";
      _saveSelectedToolStripMenuItem.Image = Properties.Resources.Upload16x16;

      _contextMenuStrip.SuspendLayout();
      _contextMenuStrip.Items.Add( _loadToolStripMenuItem );
      _contextMenuStrip.Items.Add( _rebootToolStripMenuItem );
      _contextMenuStrip.Items.Add( _saveToolStripMenuItem );
      _contextMenuStrip.Items.Add( _saveSelectedToolStripMenuItem );
      
      AllowUserToAddRows = false;
      AllowUserToDeleteRows = false;
      AllowUserToOrderColumns = true;
      AllowUserToResizeRows = false;
      BackgroundColor = Color.White;
      CellBorderStyle = DataGridViewCellBorderStyle.None;
      Dock = DockStyle.Fill;
      EnableHeadersVisualStyles = false;
      Font = new Font("Consolas", 10F);
      GridColor = Color.FromArgb( 255, 244, 244, 244 );
      MultiSelect = true;
      ReadOnly = true;
      RowHeadersVisible = false;
      RowsDefaultCellStyle = new DataGridViewCellStyle{ Padding = new Padding( 0 ),  WrapMode = DataGridViewTriState.False };
      RowTemplate.Height = 18;
      SelectionMode = DataGridViewSelectionMode.FullRowSelect;
      Size = new Size( 200, 100 );

      _contextMenuStrip.ResumeLayout( false );
      _contextMenuStrip.PerformLayout();
      ResumeLayout( false );
      PerformLayout();
    }

    #endregion

    #region ctor

    public FilterDataGridView()
    {
      InitializeComponent();
    }

    public FilterDataGridView( Managers.FilterManager manager ) : this()
    {
      Initialize( manager );
    }

    #endregion

    #region Methods

    /// <summary>
    /// RowSelectedIndex is -1 unless exactly one row is selected. Otherwise the row index is used
    /// directly as the repository key, which relies on Fill writing the i-th enumerated item into
    /// row i.
    /// </summary>
    public Filter SelectedFilter => RowSelectedIndex == -1 ? null : _manager.Repository.GetByKey( RowSelectedIndex );

    public void Initialize( Managers.FilterManager manager )
    {
      if( _isInitialized ) return;

      _manager = manager;
      _isInitialized = true;

      InitEvents();
    }

    /// <summary>
    /// Without clear, existing rows are overwritten in place and rows are only appended past
    /// RowCount. The removal and clear handlers pass true so that no leftover rows remain.
    /// </summary>
    protected override void Fill( bool clear = false )
    {
      if( clear ) Clear();
      int i = 0;
      foreach( var item in _manager.Repository.Get() )
      {
        FillRow( i, item );
        i++;
      }
    }

    /// <summary>
    /// Fill passes indexes in sequence, so rowIndex equals RowCount when a row is missing, and
    /// Rows.Add returns that same index. item.Color is cast to int and read as ARGB.
    /// </summary>
    protected override void FillRow( int rowIndex, Filter item )
    {
      if( rowIndex >= RowCount )
        rowIndex = Rows.Add();

      this[ 0, rowIndex ].Value = rowIndex + 1;
      this[ 1, rowIndex ].Value = item.Enabled;
      this[ 2, rowIndex ].Value = item.Type.ToString();
      this[ 3, rowIndex ].Value = item.Label;
      Rows[ rowIndex ].DefaultCellStyle.ForeColor = Color.FromArgb( (int)item.Color );
      Rows[ rowIndex ].DefaultCellStyle.BackColor = item.Enabled ? Color.White : Color.LightGray;
    }

    /// <summary>
    /// The single-item and range events for add and edit all discard their argument and refill in
    /// place. Removal refills from empty.
    /// </summary>
    private void InitEvents()
    {
      _manager.Repository.RemovedAll += ManagerOnCleared;
      _manager.Repository.Added += filter => ManagerOnUpdate();
      _manager.Repository.AddedRange += filters => ManagerOnUpdate();
      _manager.Repository.Edited += filter => ManagerOnUpdate();
      _manager.Repository.EditedRange += filters => ManagerOnUpdate();
      _manager.Repository.HierarchyChanged += ManagerOnUpdate;
      _manager.Repository.Removed += ManagerOnRemoved;

      _loadToolStripMenuItem.Click += LoadToolStripMenuItemOnClick;
      _rebootToolStripMenuItem.Click += RebootToolStripMenuItemOnClick;
      _saveToolStripMenuItem.Click += SaveToolStripMenuItemOnClick;
      _saveSelectedToolStripMenuItem.Click += SaveSelectedToolStripMenuItemOnClick;
    }

    /// <summary>
    /// Acts only on clicks in column 1 of data rows (the header row has index -1). The grid is
    /// ReadOnly, so the flag is changed on the repository filter rather than in the cell.
    /// </summary>
    protected override void OnCellContentClick( DataGridViewCellEventArgs e )
    {
      if( e.ColumnIndex != 1 || e.RowIndex == -1 ) return;

      _manager.Repository.GetByKey( e.RowIndex ).Enabled = !_manager.Repository.GetByKey( e.RowIndex ).Enabled;
    }

    /// <summary>
    /// Reacts to the right button only. Save-selected is enabled when any row is selected and save
    /// is enabled when any row exists. The menu opens at the click point.
    /// </summary>
    protected override void OnMouseClick( MouseEventArgs e )
    {
      base.OnMouseClick( e );
      if( (e.Button & MouseButtons.Right) == 0 ) return;

      _saveSelectedToolStripMenuItem.Enabled = SelectedRows.Count != 0;
      _saveToolStripMenuItem.Enabled = RowCount > 0;
      _contextMenuStrip.Show( this, e.Location );
    }

    protected override void OnSelectionChanged( EventArgs e )
    {
      if( CurrentCell == null ) return;
      // One selected row gives its index. Zero or several give -1. With no current cell the
      // previous value is kept.
      RowSelectedIndex = SelectedRows.Count <= 1 && SelectedRows.Count != 0 ? CurrentCell.RowIndex : -1;
    }

    #region

    private void ManagerOnCleared()
    {
      Fill( true );
    }

    /// <summary>
    /// After refilling, a removed selection at row 3 moves to row 2 through SelectPrevious. Row 0
    /// (or -1) is reapplied as is.
    /// </summary>
    private void ManagerOnRemoved( Filter filter )
    {
      Fill( true );
      if( RowCount == 0 ) RowSelectedIndex = -1;
      else
      {
        if( RowSelectedIndex > 0 ) SelectPrevious();
        else SetSelection( RowSelectedIndex );
      }
    }

    private void ManagerOnUpdate()
    {
      Fill( false );
    }

    #endregion

    #endregion

    #region

    private void SaveSelectedToolStripMenuItemOnClick( object sender, EventArgs e )
    {
      var rows = new List<Filter>();
      // Collects filters by each selected row's index, in SelectedRows order.
      foreach( DataGridViewRow item in SelectedRows )
      {
        rows.Add( _manager.Repository.GetByKey( item.Index ) );
      }

      using( var fileDialog = FileDialogs.SaveFileDialogManager.SaveFileDialogs[Properties.Resources.ExtensionFilter] )
      {
        fileDialog.InitialDirectory = Properties.Settings.Default.FilterPath;
        // On cancel nothing is saved and the remembered folder is unchanged.
        if( fileDialog.ShowDialog() != DialogResult.OK )
          return;

        _manager.Save( fileDialog.FileName, rows );

        // Stores the chosen file's folder and persists settings so that the next dialog opens
        // there. This runs only after Save returns.
        Properties.Settings.Default.FilterPath = new FileInfo( fileDialog.FileName ).DirectoryName;
        Properties.Settings.Default.Save();
      }
    }

    private void SaveToolStripMenuItemOnClick( object sender, EventArgs e )
    {
      using( var fileDialog = FileDialogs.SaveFileDialogManager.SaveFileDialogs[Properties.Resources.ExtensionFilter] )
      {
        fileDialog.InitialDirectory = Properties.Settings.Default.FilterPath;

        if( fileDialog.ShowDialog() != DialogResult.OK )
          return;

        // Passes null in place of the selection list used by the save-selected handler.
        _manager.Save( fileDialog.FileName, null );

        Properties.Settings.Default.FilterPath = new FileInfo( fileDialog.FileName ).DirectoryName;
        Properties.Settings.Default.Save();
      }
    }

    private void RebootToolStripMenuItemOnClick( object sender, EventArgs e )
    {
      using( var fileDialog = FileDialogs.OpenFileDialogManager.OpenFileDialogs[Properties.Resources.ExtensionFilter] )
      {
        fileDialog.InitialDirectory = Properties.Settings.Default.FilterPath;

        if( fileDialog.ShowDialog() != DialogResult.OK )
          return;

        // The second argument is true here and false in the load handler.
        _manager.Load( fileDialog.FileName ,true );

        Properties.Settings.Default.FilterPath = new FileInfo( fileDialog.FileName ).DirectoryName;
        Properties.Settings.Default.Save();
      }
    }

    private void LoadToolStripMenuItemOnClick( object sender, EventArgs e )
    {
      using( var fileDialog = FileDialogs.OpenFileDialogManager.OpenFileDialogs[Properties.Resources.ExtensionFilter] )
      {
        fileDialog.InitialDirectory = Properties.Settings.Default.FilterPath;
        if( fileDialog.ShowDialog() != DialogResult.OK )
          return;

        _manager.Load( fileDialog.FileName, false );

        Properties.Settings.Default.FilterPath = new FileInfo( fileDialog.FileName ).DirectoryName;
        Properties.Settings.Default.Save();
      }
    }

    #endregion
  }
}
