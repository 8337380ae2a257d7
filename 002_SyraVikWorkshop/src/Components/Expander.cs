/*
 * A collapsible panel: a header row (a TableLayoutPanel with the toggle button in column 0 and the
 * label in column 1) sits above a scrolling container panel that holds a replaceable content
 * panel. Clicking the button or the label flips IsExpanded, which swaps the button image, sets
 * Height to the header alone or to header plus content, and raises ExpandedChanged. Width changes
 * flow down from the control to the header and the container. A container resize flows back up: it
 * widens the content and recomputes the control's Height. The constructor must build the child
 * controls before setting images or hooking events.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
  public class Expander : Panel
  {
    #region FIELDS

    private TableLayoutPanel _headerPanel;
    private Panel _containerPanel;
    private Panel _contentPanel;
    private Button _expandButton;
    private Label _headerLabel;

    private Image _collapsedImage;
    private Image _expandedImage;
    private bool _isExpanded;

    private bool _isEquilateralExpandedButton;

    #endregion

    #region CONSTRUCTORS

    /// <summary>
    /// The order is required: InitializeComponent creates the button, label and panels that the
    /// image setters in Init and the subscriptions in InitEvents dereference.
    /// </summary>
    public Expander()
    {
      InitializeComponent();
      Init();
      InitUI();
      InitEvents();
    }

    #endregion

    #region PROPERTIES

    /// <summary>
    /// The setter updates the button at once. While the control is expanded, the new image is only
    /// stored until the next collapse.
    /// </summary>
    [TypeConverter(typeof(Image)), DisplayName( "CollapsedImage" ), Description( "Изображение скрытого" ), Category( "Внешний вид" )]
    public Image CollapsedImage
    {
      get => _collapsedImage;
      set
      {
        _collapsedImage = value;
        _expandButton.BackgroundImage = IsExpanded ? _expandedImage : _collapsedImage;
      }
    }

    [TypeConverter(typeof(Button)), DisplayName( "ExpandedButton" ), Description( "Кнопка состояния" ), Category( "Данные" )]
    public Button ExpandedButton => _expandButton;

    [TypeConverter(typeof(Image)), DisplayName( "ExpandedImage" ), Description( "Изображение раскрытого" ), Category( "Внешний вид" )]
    public Image ExpandedImage
    {
      get => _expandedImage;
      set
      {
        _expandedImage = value;
        _expandButton.BackgroundImage = IsExpanded ? _expandedImage : _collapsedImage;
      }
    }

    /// <summary>
    /// Setting true shrinks the button to a square of its shorter side, for example 24x16 becomes
    /// 16x16, then recomputes the header height. Setting false leaves the current size as it is.
    /// </summary>
    [DisplayName( "IsEquilateralExpandedButton" ), Description( "Равносторонняя кнопка" ), Category( "Внешний вид" ), DefaultValue( false )]
    public bool IsEquilateralExpandedButton
    {
      get => _isEquilateralExpandedButton;
      set
      {
        _isEquilateralExpandedButton = value;
        if( !_isEquilateralExpandedButton ) return;
        var size = _expandButton.Width > _expandButton.Height ? _expandButton.Height : _expandButton.Width;
        _expandButton.Size = new Size( size, size );
        ChangeHeaderPanelHeight();
      }
    }

    /// <summary>
    /// When false, the IsExpanded setter ignores every assignment, including ones made from code,
    /// so the state is frozen.
    /// </summary>
    [DisplayName( "CanToggle" ), Description( "Индикатор возможности изменения состояния" ), Category( "Внешний вид" ), DefaultValue( true )]
    public bool CanToggle { get; set; }

    [DisplayName( "Container" ), Description( "Панель контейнер" ), Category( "Внешний вид" )]
    public Panel Container => _containerPanel;

    /// <summary>
    /// Clears the container only when a previous content panel exists, then adds the new one and
    /// copies its MinimumSize to the container. Layout is suspended on both levels so it runs once
    /// at the end.
    /// </summary>
    [DisplayName( "Content" ), Description( "Панель контента" ), Category( "Данные" )]
    public Panel Content
    {
      get => _contentPanel;
      set
      {
        SuspendLayout();
        _containerPanel.SuspendLayout();

        if( _contentPanel != null )
        {
          _containerPanel.Controls.Clear();
        }

        _contentPanel = value;
        _containerPanel.MinimumSize = _contentPanel.MinimumSize;
        _containerPanel.Controls.Add( _contentPanel );

        _containerPanel.ResumeLayout( false );
        _containerPanel.PerformLayout();
        ResumeLayout( false );
        PerformLayout();
      }
    }

    [DisplayName( "Header" ), Description( "Заголовок" ), Category( "Внешний вид" ), DefaultValue( "Expander" )]
    public string Header
    {
      get => _headerLabel.Text;
      set => _headerLabel.Text = value;
    }
    [TypeConverter(typeof(Label)), DisplayName( "HeaderLabel" ), Description( "Надпись заголовка" ), Category( "Данные" )]
    public Label HeaderLabel => _headerLabel;

    [TypeConverter(typeof(TableLayoutPanel)), DisplayName( "HeaderPanel" ), Description( "Панель заголовка" ), Category( "Данные" )]
    public TableLayoutPanel HeaderPanel => _headerPanel;

    [DisplayName( "HeaderHeight" ), Description( "Высота заголовка" ), Category( "Внешний вид" )]
    public int HeaderHeight => _headerPanel.Height;

    [TypeConverter(typeof(Padding)), DisplayName( "HeaderPadding" ), Description( "Внутрение оступы заголовка" ), Category( "Внешний вид" ), DefaultValue( typeof( Padding ),"3, 3, 3, 3")]
    public Padding HeaderPadding { get; set; }

    /// <summary>
    /// Returns early when toggling is disabled or the value is unchanged, so ExpandedChanged fires
    /// only on a real change. With a 22-pixel header and 100-pixel content, Height becomes 122 when
    /// expanded and 22 when collapsed. _isExpanded is set before Height because the container
    /// resize handler, triggered by the height change, reads IsExpanded.
    /// </summary>
    [DisplayName( "IsExpanded" ), Description( "Индикатор состояния" ), Category( "Внешний вид" ), DefaultValue( true )]
    public bool IsExpanded
    {
      get => _isExpanded;
      set
      {
        if( !CanToggle || _isExpanded == value ) return;
        _expandButton.BackgroundImage = value ? ExpandedImage : CollapsedImage;
        _isExpanded = value;
        Height = value ? HeaderHeight + Content.Height : HeaderHeight;
        ExpandedChanged?.Invoke();
      }
    }

    /// <summary>
    /// Uses the same formula as the IsExpanded setter but falls back to the header height when
    /// Content is null.
    /// </summary>
    public int AdvisableClientHeight => IsExpanded && Content != null ? Content.Height + HeaderHeight : HeaderHeight;

    #endregion

    #region EVENTS

    public event Action ExpandedChanged;

    #endregion

    #region METHODS

    /// <summary>
    /// Takes the taller of the button and the label so that neither is clipped.
    /// </summary>
    private void ChangeHeaderPanelHeight()
    {
      _headerPanel.Height = _expandButton.Height > _headerLabel.Height ? _expandButton.Height : _headerLabel.Height;
    }

    private void Init()
    {
      // The field is written directly to bypass the setter, which would resize the control and
      // raise ExpandedChanged during construction.
      _isExpanded = true;
      CanToggle = true;
      CollapsedImage = Properties.Resources.DownArrow16x16;
      ExpandedImage = Properties.Resources.UpArrow16x16;
    }

    private void InitUI()
    {
    }

    private void InitEvents()
    {
      _expandButton.Click += ExpandButtonOnClick;
      _headerLabel.Click += HeaderLabelOnClick;
      _containerPanel.Resize += ContainerPanelOnResize;
    }

    /// <summary>
    /// Only widths follow the control here. Heights are driven by IsExpanded and the container
    /// resize handler.
    /// </summary>
    protected override void OnResize( EventArgs eventargs )
    {
      base.OnResize( eventargs );
      _headerPanel.Size = new Size( Width, _headerPanel.Height );
      _containerPanel.Width = Width;
    }

    /// <summary>
    /// The content is matched to the container's client width, which excludes a vertical scrollbar.
    /// This handler uses Container.Height, whereas the IsExpanded setter uses Content.Height.
    /// </summary>
    private void ContainerPanelOnResize( object sender, EventArgs e )
    {
      SuspendLayout();
      _containerPanel.SuspendLayout();

      if( _contentPanel != null )
        _contentPanel.Width = _containerPanel.ClientSize.Width;

      Height = IsExpanded ? HeaderHeight + Container.Height : HeaderHeight;

      _containerPanel.ResumeLayout( false );
      _containerPanel.PerformLayout();
      ResumeLayout( false );
      PerformLayout();
    }

    private void HeaderLabelOnClick( object sender, EventArgs e )
    {
      IsExpanded = !IsExpanded;
    }

    /// <summary>
    /// Virtual, so a subclass can change what a button click does. A label click always toggles.
    /// </summary>
    protected virtual void ExpandButtonOnClick( object sender, EventArgs e )
    {
      IsExpanded = !IsExpanded;
    }

    #endregion

    #region

    private System.ComponentModel.IContainer components = null;

    #region Component Designer generated code

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be
    /// disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      // components stays null in this class, so only the base disposal runs.
      if( disposing && (components != null) )
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      _headerPanel = new TableLayoutPanel();
      _containerPanel = new Panel();
      _contentPanel = new Panel();
      _expandButton = new Button();
      _headerLabel = new Label();
      _headerPanel.SuspendLayout();
      _containerPanel.SuspendLayout();
      SuspendLayout();

      // 
      // ButtonCollapse
      //
      _expandButton.BackgroundImageLayout = ImageLayout.Stretch;
      _expandButton.Dock = DockStyle.Fill;
      _expandButton.FlatStyle = FlatStyle.Flat;
      _expandButton.FlatAppearance.BorderSize = 0;
      _expandButton.FlatAppearance.MouseDownBackColor = _expandButton.BackColor;
      _expandButton.FlatAppearance.MouseOverBackColor = _expandButton.BackColor;
      _expandButton.Location = new Point( 0, 0 );
      _expandButton.Margin = new Padding( 3 );
      _expandButton.Name = "ExpandButton";
      _expandButton.Size = new Size( 16, 16 );
      _expandButton.TabStop = false;
      _expandButton.UseVisualStyleBackColor = true;

      // 
      // LabelHeader
      //
      _headerLabel.AutoSize = true;
      _headerLabel.Location = new Point( 0, 0 );
      _headerLabel.Name = "HeaderLabel";
      _headerLabel.Text = "Header Text";
      _headerLabel.TextAlign = ContentAlignment.MiddleLeft;

      // 
      // PanelHeader
      //
      _headerPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      _headerPanel.ColumnCount = 2;
      _headerPanel.ColumnStyles.Add( new ColumnStyle( SizeType.AutoSize ) );
      _headerPanel.ColumnStyles.Add( new ColumnStyle( SizeType.AutoSize ) );
      _headerPanel.Controls.Add( _expandButton, 0, 0 );
      _headerPanel.Controls.Add( _headerLabel, 1, 0 );
      _headerPanel.Location = new Point( 0, 0 );
      _headerPanel.Name = "HeaderPanel";
      _headerPanel.Padding = new Padding( 0 );
      _headerPanel.RowCount = 1;
      _headerPanel.RowStyles.Add( new RowStyle( SizeType.AutoSize ) );
      _headerPanel.Size = new Size( _headerPanel.Width, _expandButton.Height > _headerLabel.Height ? _expandButton.Height : _headerLabel.Height );

      // 
      // PanelContent
      //
      _contentPanel.AutoSize = true;
      _contentPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
      _contentPanel.Location = new Point( 0, 0 );
      _contentPanel.Name = "ContentPanel";
      _contentPanel.Padding = new Padding( 0 );

      // 
      // PanelContainer
      //
      _containerPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      _containerPanel.AutoScroll = true;
      _containerPanel.Controls.Add( _contentPanel );
      _containerPanel.Location = new Point( 0, _headerPanel.Height );
      _containerPanel.Margin = new Padding( 0 );
      _containerPanel.Name = "ContainerPanel";
      _containerPanel.Padding = new Padding( 0 );

      //
      // Expander
      //
      ClientSize = new Size( 200, 100 );
      Controls.Add( _containerPanel );
      Controls.Add( _headerPanel );
      Name = "Expander";

      _headerPanel.ResumeLayout( false );
      _headerPanel.PerformLayout();
      _containerPanel.ResumeLayout( false );
      _containerPanel.PerformLayout();
      ResumeLayout( false );
      PerformLayout();
    }

    #endregion
    #endregion
  }
}
