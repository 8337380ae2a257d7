/*
 * Collapsible panel: a header row holds a toggle button and a title label above a Content panel
 * that fills the rest of the control. Expanding and collapsing work by resizing the whole control
 * rather than hiding Content. Clicking the button, and the label when CanTitleExpand is on, flips
 * IsExpanded. That setter swaps the button image and sets the height through ContentHeight, which
 * always adds HeaderHeight back on. InitializeComponent must run before any property is touched,
 * because every header and content property reads child controls it creates.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Views
{
    public class ExpanderView : UserControl
    {
        /// <summary>
        /// Shared defaults from the project resources. Each instance starts with these and can
        /// replace them through CollapsedImage and ExpandedImage.
        /// </summary>
        private static readonly Image DefaultCollapsedImage = Resources.DownArrow16x16;
        private static readonly Image DefaultExpendedImage  = Resources.UpArrow16x16;

        private Image _collapsedImage = DefaultCollapsedImage;
        private Image _expandedImage  = DefaultExpendedImage;
        
        private IContainer components = null;
        private bool       _isExpanded;

        private TableLayoutPanel _headerTableLayoutPanel;
        private Button           HeaderButton;
        private Label            HeaderLabel;
        public Panel             Content;
        private bool             _canTitleExpand = false;
        public bool CanTitleExpand
        {
            get => _canTitleExpand;
            set
            {
                // The early return keeps OnExpand from being attached to the label twice when true
                // is assigned repeatedly.
                if (_canTitleExpand == value) { return; }

                _canTitleExpand = value;
                if (_canTitleExpand) { HeaderLabel.Click += OnExpand; }
                else { HeaderLabel.Click -= OnExpand; }
            }
        }

        public Image CollapsedImage
        {
            get => _collapsedImage;
            // Assigning here does not repaint the button; the image is picked up only when
            // IsExpanded next changes.
            set => _collapsedImage = value;
        }

        public Image ExpandedImage
        {
            get => _expandedImage;
            set => _expandedImage = value;
        }

        public bool HeaderAutoSize
        {
            get => _headerTableLayoutPanel.AutoSize;
            set => _headerTableLayoutPanel.AutoSize = value;
        }

        public uint HeaderHeight
        {
            get => (uint)_headerTableLayoutPanel.Height;
            set => _headerTableLayoutPanel.Height = (int)value;
        }

        public uint HeaderMaxHeight
        {
            get => (uint)_headerTableLayoutPanel.MaximumSize.Height;
            // Only the height limit changes; the existing maximum width is carried over.
            set => _headerTableLayoutPanel.MaximumSize =
                new Size(_headerTableLayoutPanel.MaximumSize.Width, (int)value);
        }

        public uint HeaderMinHeight
        {
            get => (uint)_headerTableLayoutPanel.MinimumSize.Height;
            set => _headerTableLayoutPanel.MinimumSize =
                new Size(_headerTableLayoutPanel.MinimumSize.Width, (int)value);
        }

        public Color HeaderBackgroundColor
        {
            get => _headerTableLayoutPanel.BackColor;
            set => _headerTableLayoutPanel.BackColor = value;
        }

        public Color HeaderForegroundColor
        {
            get => HeaderLabel.ForeColor;
            set => HeaderLabel.ForeColor = value;
        }

        public Font HeaderFont
        {
            get => HeaderLabel.Font;
            set => HeaderLabel.Font = value;
        }

        public Padding HeaderPadding
        {
            get => _headerTableLayoutPanel.Padding;
            set => _headerTableLayoutPanel.Padding = value;
        }

        public string Title
        {
            get => HeaderLabel.Text;
            set => HeaderLabel.Text = value;
        }

        public uint ContentHeight
        {
            // Derived from the total control height, e.g. 232 total with a 24 px header gives 208.
            get => (uint) (Height - HeaderHeight);
            set
            {
                // Content has no height of its own here: it is docked to fill, so the control
                // height decides it.
                Height = (int)(value + HeaderHeight);
            }
        }

        public uint ContentMaxHeight
        {
            get => (uint)(MaximumSize.Height - HeaderHeight);
            set => MaximumSize = new Size(Content.MaximumSize.Width, (int)(value + HeaderHeight));
        }

        public uint ContentMinHeight
        {
            get => (uint)(Content.MinimumSize.Height + HeaderHeight);
            set => Content.MinimumSize = new Size(Content.MinimumSize.Width, (int)(value + HeaderHeight));
        }

        public bool IsExpanded
        {
            get => _isExpanded;
            set
            {
                if (_isExpanded == value) { return; }

                _isExpanded                       = value;
                // The image is updated before resizing, so the button matches the new state even
                // if the resize is constrained.
                HeaderButton.BackgroundImage = _isExpanded ? ExpandedImage : CollapsedImage;
                // Expanding grows the control to its maximum: ContentMaxHeight is
                // MaximumSize.Height minus the header, and ContentHeight adds the header back,
                // e.g. 232 - 24 + 24 = 232. Collapsing leaves only the header height.
                if (_isExpanded) { ContentHeight  = ContentMaxHeight; }
                else { ContentHeight              = 0; }
            }
        }

        public event Action ExpandChanged;

        public ExpanderView(bool isExpanded = true)
        {
            InitializeComponent();
            // Because the field starts false, passing false hits the setter's early return,
            // leaving the designer size and no button image.
            IsExpanded = isExpanded;
        }

        protected void OnExpand(object sender, EventArgs e) {
            IsExpanded = !IsExpanded;
        }

        protected void OnHeaderResize(object sender, EventArgs e) {
            // Keeps the button column as wide as the header is tall, so a 24 px header gives a 24
            // px column and a square button.
            _headerTableLayoutPanel.ColumnStyles[0].Width = HeaderHeight;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Code generated by Windows Form Designer

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            _headerTableLayoutPanel = new TableLayoutPanel();
            HeaderButton = new Button();
            HeaderLabel = new Label();
            Content = new Panel();
            _headerTableLayoutPanel.SuspendLayout();
            SuspendLayout();
            // 
            // _headerTableLayoutPanel
            // 
            _headerTableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            _headerTableLayoutPanel.BackgroundImageLayout = ImageLayout.None;
            _headerTableLayoutPanel.ColumnCount = 2;
            _headerTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
            _headerTableLayoutPanel.ColumnStyles.Add(new ColumnStyle());
            _headerTableLayoutPanel.Controls.Add(HeaderButton, 0, 0);
            _headerTableLayoutPanel.Controls.Add(HeaderLabel, 1, 0);
            _headerTableLayoutPanel.Dock = DockStyle.Top;
            _headerTableLayoutPanel.Location = new Point(0, 0);
            _headerTableLayoutPanel.MinimumSize = new Size(25, 8);
            _headerTableLayoutPanel.Name = "_headerTableLayoutPanel";
            _headerTableLayoutPanel.RowCount = 1;
            _headerTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            _headerTableLayoutPanel.Size = new Size(355, 24);
            _headerTableLayoutPanel.TabIndex = 0;
            _headerTableLayoutPanel.Resize += OnHeaderResize;
            // 
            // HeaderButton
            // 
            HeaderButton.AutoSize = true;
            HeaderButton.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            HeaderButton.BackgroundImageLayout = ImageLayout.Stretch;
            HeaderButton.Dock = DockStyle.Fill;
            HeaderButton.FlatAppearance.BorderSize = 0;
            HeaderButton.FlatStyle = FlatStyle.Flat;
            HeaderButton.Location = new Point(3, 3);
            HeaderButton.Name = "HeaderButton";
            HeaderButton.Size = new Size(14, 18);
            HeaderButton.TabIndex = 0;
            HeaderButton.TabStop = false;
            HeaderButton.UseVisualStyleBackColor = true;
            HeaderButton.Click += OnExpand;
            // 
            // HeaderLabel
            // 
            HeaderLabel.AutoSize = true;
            HeaderLabel.Dock = DockStyle.Fill;
            HeaderLabel.Location = new Point(23, 0);
            HeaderLabel.Name = "HeaderLabel";
            HeaderLabel.Size = new Size(329, 24);
            HeaderLabel.TabIndex = 1;
            HeaderLabel.Text = "label1";
            // 
            // Content
            // 
            Content.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Content.BackColor = SystemColors.ActiveBorder;
            Content.BorderStyle = BorderStyle.Fixed3D;
            Content.Dock = DockStyle.Fill;
            Content.Location = new Point(0, 24);
            Content.MinimumSize = new Size(25, 25);
            Content.Name = "Content";
            Content.Size = new Size(355, 208);
            Content.TabIndex = 1;
            // 
            // ExpanderView
            // 
            AutoScaleDimensions = new SizeF(8F, 16F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(Content);
            Controls.Add(_headerTableLayoutPanel);
            MinimumSize = new Size(25, 50);
            Name = "ExpanderView";
            Size = new Size(355, 232);
            _headerTableLayoutPanel.ResumeLayout(false);
            _headerTableLayoutPanel.PerformLayout();
            ResumeLayout(false);
        }

        #endregion

    }
}
