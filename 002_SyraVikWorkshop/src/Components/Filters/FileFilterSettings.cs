/*
 * Shows a settings panel for a file-channel filter with three two-character hex fields: message
 * type, source NND and target NND. Each field has a read-only caption and an "x" reset button.
 * SetUI copies the attached FileFilter into the boxes as two hex digits, or "XX" when a field is
 * off, and ResetUI sets all three to "XX" and disables them. Edits flow back the other way: each
 * box's TextChanged handler parses its text and sets the matching Enabled flag and value on the
 * filter. The reset buttons only write "XX", so that same handler turns the field off.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

// ReSharper disable LocalizableElement

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Настройки фильтра канала файла
    /// </summary>
    public class FileFilterSettings : FilterSettings
    {
        // fields
        private TextBox _messageTypeFilterLabelTextBox;
        /// <summary>
        /// Holds the editable value; its two-'&amp;' mask accepts any ASCII character, so hex is
        /// only checked when TextChanged parses the text.
        /// </summary>
        private MaskedTextBox _messageTypeFilterMaskedTextBox;
        private Button _resetMessageTypeFilterButton;

        private TextBox _sourceNndFilterLabelTextBox;
        private MaskedTextBox _sourceNndFilterMaskedTextBox;
        private Button _resetSourceNndFilterButton;

        private TextBox _targetNndFilterLabelTextBox;
        private MaskedTextBox _targetNndFilterMaskedTextBox;
        private Button _resetTargetNndFilterButton;

        // constructor
        /// <inheritdoc />
        public FileFilterSettings()
        {
            // Must run before InitEvents, because the controls that the handlers attach to are
            // created there.
            InitializeComponent();

            InitEvents();
        }

        // properties
        private FileFilter CurrentFilter => (FileFilter)filter;

        // methods
        /// <inheritdoc />
        protected override void ResetUI()
        {
            // Layout of the control and its table is held off while the child controls change,
            // then resumed and run once at the end.
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();

            base.ResetUI();

            // Setting these texts raises TextChanged, so if a filter is still attached, its three
            // checks are switched off as well.
            _messageTypeFilterMaskedTextBox.Text = "XX";
            _sourceNndFilterMaskedTextBox.Text = "XX";
            _targetNndFilterMaskedTextBox.Text = "XX";

            // Boxes and reset buttons stay disabled until SetUI enables them again.
            _messageTypeFilterMaskedTextBox.Enabled = _resetMessageTypeFilterButton.Enabled = false;
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = false;
            _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled = false;

            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();

        }

        /// <inheritdoc />
        protected override void SetUI()
        {
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();

            base.SetUI();

            // SetUI reads CurrentFilter directly, so a FileFilter must be attached. For example,
            // MessageType 0x0A with its flag on shows "0A"; the TextChanged this raises parses
            // "0A" back to 0x0A and sets the flag on, so the round trip leaves the filter
            // unchanged. A disabled field shows "XX" and stays disabled.
            _messageTypeFilterMaskedTextBox.Text = CurrentFilter.EnabledMessageType
                ? CurrentFilter.MessageType.ToString("X2")
                : "XX";
            _sourceNndFilterMaskedTextBox.Text = CurrentFilter.EnabledSourceNnd
                ? CurrentFilter.SourceNnd.ToString("X2")
                : "XX";
            _targetNndFilterMaskedTextBox.Text = CurrentFilter.EnabledTargetNnd
                ? CurrentFilter.TargetNnd.ToString("X2")
                : "XX";
            _messageTypeFilterMaskedTextBox.Enabled = _resetMessageTypeFilterButton.Enabled = true;
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = true;
            _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled = true;

            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();

            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Attaches the shared KeyPress and LostFocus handlers to all three boxes, plus a
        /// TextChanged handler and a reset-button Click handler for each field.
        /// </summary>
        private void InitEvents()
        {
            // key press
            _messageTypeFilterMaskedTextBox.KeyPress
                += MaskedTextBoxKeyPress;
            _sourceNndFilterMaskedTextBox.KeyPress
                += MaskedTextBoxKeyPress;
            _targetNndFilterMaskedTextBox.KeyPress
                += MaskedTextBoxKeyPress;

            // lost focus
            _messageTypeFilterMaskedTextBox.LostFocus
                += MaskedTextBoxLostFocus;
            _sourceNndFilterMaskedTextBox.LostFocus
                += MaskedTextBoxLostFocus;
            _targetNndFilterMaskedTextBox.LostFocus
                += MaskedTextBoxLostFocus;

            // change text

            // message type
            _messageTypeFilterMaskedTextBox.TextChanged
                += MessageTypeFilterMaskedTextBoxOnTextChanged;
            _resetMessageTypeFilterButton.Click
                += ResetMessageTypeFilterButtonOnClick;

            // source nnd
            _sourceNndFilterMaskedTextBox.TextChanged
                += SourceNndFilterMaskedTextBoxOnTextChanged;
            _resetSourceNndFilterButton.Click
                += ResetSourceNndFilterButtonOnClick;

            // target nnd
            _targetNndFilterMaskedTextBox.TextChanged
                += TargetNndFilterMaskedTextBoxOnTextChanged;
            _resetTargetNndFilterButton.Click
                += ResetTargetNndFilterButtonOnClick;
        }

        private void MessageTypeFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // With no filter attached, the text only changes on screen. Otherwise CurrentFilter
            // casts filter, which must then be a FileFilter or the cast throws.
            if (filter == null)
                return;

            // Both "XX" and the empty string mean the field is cleared and matches every message
            // type; any other text that reads as hex turns the filter on.
            byte messageType;
            // Only uppercase 'X' is replaced, so a lowercase "3x" fails the hex parse and disables
            // the field like any other non-hex text.
            if (_messageTypeFilterMaskedTextBox.Text != "XX" && _messageTypeFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_messageTypeFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out messageType))
            {
                CurrentFilter.EnabledMessageType = true;
                // A half-filled entry keeps its 'X' placeholder, so "3X" is read as 0x30 and "X3"
                // as 0x03. The two-character mask keeps the value within 0x00..0xFF, and a non-hex
                // character such as 'G' turns the filter off.
                CurrentFilter.MessageType = messageType;
            }
            else
            {
                CurrentFilter.EnabledMessageType = false;
            }
        }
        /// <summary>
        /// Writing "XX" raises TextChanged, whose handler clears EnabledMessageType; the stored
        /// MessageType value itself is left as it was.
        /// </summary>
        private void ResetMessageTypeFilterButtonOnClick(object sender, EventArgs e)
        {
            _messageTypeFilterMaskedTextBox.Text = "XX";
        }

        private void ResetTargetNndFilterButtonOnClick(object sender, EventArgs e)
        {
            _targetNndFilterMaskedTextBox.Text = "XX";
        }

        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
        {
            _sourceNndFilterMaskedTextBox.Text = "XX";
        }

        private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null)
                return;

            byte sourceNnd;
            // Follows the same rules as the message-type handler: "XX" or empty disables the
            // check, while "AX" becomes 0xA0 and enables the source check.
            if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                CurrentFilter.EnabledSourceNnd = true;
                CurrentFilter.SourceNnd = sourceNnd;
            }
            else
            {
                // SourceNnd keeps its last value while disabled, but SetUI shows "XX" for it
                // because it checks the flag first.
                CurrentFilter.EnabledSourceNnd = false;
            }
        }

        private void TargetNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null)
                return;

            byte targetNnd;
            // Mirrors the source handler for the target NND; for example, "FF" sets TargetNnd to
            // 255 and turns the target check on.
            if (_targetNndFilterMaskedTextBox.Text != "XX" && _targetNndFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_targetNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetNnd))
            {
                CurrentFilter.EnabledTargetNnd = true;
                CurrentFilter.TargetNnd = targetNnd;
            }
            else
            {
                CurrentFilter.EnabledTargetNnd = false;
            }
        }

        #region Код, автоматически созданный конструктором компонентов

        /// <summary> 
        /// Требуемый метод для поддержки конструктора — не изменяйте 
        /// содержимое этого метода с помощью редактора кода.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            TableLayoutPanel = new TableLayoutPanelWithSeparator();
            _messageTypeFilterLabelTextBox = new TextBox();
            _messageTypeFilterMaskedTextBox = new MaskedTextBox();
            _resetMessageTypeFilterButton = new Button();
            _sourceNndFilterLabelTextBox = new TextBox();
            _sourceNndFilterMaskedTextBox = new MaskedTextBox();
            _resetSourceNndFilterButton = new Button();
            _targetNndFilterLabelTextBox = new TextBox();
            _targetNndFilterMaskedTextBox = new MaskedTextBox();
            _resetTargetNndFilterButton = new Button();

            TableLayoutPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left
                                      | AnchorStyles.Right;
            TableLayoutPanel.ColumnCount = 4;
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 4F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.FirstColumnMinWidth = 10F;
            TableLayoutPanel.Margin = new Padding(0);
            TableLayoutPanel.MinimumSize = new System.Drawing.Size(50, 25);
            TableLayoutPanel.RowCount = 3;
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.SecondColumnMinWidth = 10F;

            TableLayoutPanel.SetSeparator(1);

            _messageTypeFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _messageTypeFilterLabelTextBox.Dock = DockStyle.Fill;
            _messageTypeFilterLabelTextBox.Margin = new Padding(0);
            _messageTypeFilterLabelTextBox.Name = "MessageTypeFilterLabelTextBox";
            _messageTypeFilterLabelTextBox.ReadOnly = true;
            _messageTypeFilterLabelTextBox.Text = "Тип сообщения";

            _messageTypeFilterMaskedTextBox.AllowPromptAsInput = true;
            _messageTypeFilterMaskedTextBox.AsciiOnly = true;
            _messageTypeFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _messageTypeFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _messageTypeFilterMaskedTextBox.Dock = DockStyle.Fill;
            _messageTypeFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _messageTypeFilterMaskedTextBox.Margin = new Padding(0);
            _messageTypeFilterMaskedTextBox.Mask = new string('&', 2);
            _messageTypeFilterMaskedTextBox.Name = "MessageTypeFilterMaskedTextBox";
            _messageTypeFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;

            _resetMessageTypeFilterButton.Margin = new Padding(0);
            _resetMessageTypeFilterButton.Name = "ResetMessageTypeFilterButton";
            _resetMessageTypeFilterButton.Padding = new Padding(0);
            _resetMessageTypeFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetMessageTypeFilterButton.Text = "x";
            _resetMessageTypeFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            _targetNndFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _targetNndFilterLabelTextBox.Dock = DockStyle.Fill;
            _targetNndFilterLabelTextBox.Margin = new Padding(0);
            _targetNndFilterLabelTextBox.Name = "TargetNndFilterLabelTextBox";
            _targetNndFilterLabelTextBox.ReadOnly = true;
            _targetNndFilterLabelTextBox.Text = "Целевой NND";

            _targetNndFilterMaskedTextBox.AllowPromptAsInput = true;
            _targetNndFilterMaskedTextBox.AsciiOnly = true;
            _targetNndFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _targetNndFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _targetNndFilterMaskedTextBox.Dock = DockStyle.Fill;
            _targetNndFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _targetNndFilterMaskedTextBox.Margin = new Padding(0);
            _targetNndFilterMaskedTextBox.Mask = new string('&', 2);
            _targetNndFilterMaskedTextBox.Name = "TargetNndFilterMaskedTextBox";
            _targetNndFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;

            _resetTargetNndFilterButton.Margin = new Padding(0);
            _resetTargetNndFilterButton.Name = "ResetTargetNndFilterButton";
            _resetTargetNndFilterButton.Padding = new Padding(0);
            _resetTargetNndFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetTargetNndFilterButton.Text = "x";
            _resetTargetNndFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            _sourceNndFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _sourceNndFilterLabelTextBox.Dock = DockStyle.Fill;
            _sourceNndFilterLabelTextBox.Margin = new Padding(0);
            _sourceNndFilterLabelTextBox.Name = "SourceNndFilterLabelTextBox";
            _sourceNndFilterLabelTextBox.ReadOnly = true;
            _sourceNndFilterLabelTextBox.Text = "Источник NND";

            _sourceNndFilterMaskedTextBox.AllowPromptAsInput = true;
            _sourceNndFilterMaskedTextBox.AsciiOnly = true;
            _sourceNndFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _sourceNndFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _sourceNndFilterMaskedTextBox.Dock = DockStyle.Fill;
            _sourceNndFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _sourceNndFilterMaskedTextBox.Margin = new Padding(0);
            _sourceNndFilterMaskedTextBox.Mask = new string('&', 2);
            _sourceNndFilterMaskedTextBox.Name = "SourceNndFilterMaskedTextBox";
            _sourceNndFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;

            _resetSourceNndFilterButton.Margin = new Padding(0);
            _resetSourceNndFilterButton.Name = "ResetSourceNndFilterButton";
            _resetSourceNndFilterButton.Padding = new Padding(0);
            _resetSourceNndFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetSourceNndFilterButton.Text = "x";
            _resetSourceNndFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            TableLayoutPanel.SuspendLayout();

            TableLayoutPanel.Controls.Add(_messageTypeFilterLabelTextBox, 0, 0);
            TableLayoutPanel.Controls.Add(_messageTypeFilterMaskedTextBox, 2, 0);
            TableLayoutPanel.Controls.Add(_resetMessageTypeFilterButton, 3, 0);
            TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 1);
            TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 1);
            TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 1);
            TableLayoutPanel.Controls.Add(_targetNndFilterLabelTextBox, 0, 2);
            TableLayoutPanel.Controls.Add(_targetNndFilterMaskedTextBox, 2, 2);
            TableLayoutPanel.Controls.Add(_resetTargetNndFilterButton, 3, 2);
            TableLayoutPanel.Size = new System.Drawing.Size(200, 100);

            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(TableLayoutPanel);
            DoubleBuffered = true;
            Name = "FileFilterSettings";

            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion
    }
}
