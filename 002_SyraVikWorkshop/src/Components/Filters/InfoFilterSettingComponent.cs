/*
 * Builds a collapsible settings panel for an info filter with one field, a two-character hex
 * source NND value, and a button that clears it. InitUI creates the controls, InitEvents wires
 * them, and SetUI or ResetUI either fill the box from the Filter model or blank it. Every change
 * to the box text passes through the TextChanged handler, whether it is typed, set by SetUI or
 * ResetUI, or cleared by the button. That handler writes SourceNnd and EnabledSourceNnd back into
 * the InfoFilter. "XX" is the marker for a disabled filter in every method here.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components.Filters
{
    public sealed class InfoFilterSettingComponent : FilterSettingBaseComponent
    {
	    private Expander            _infoExpander;
        private TableLayoutPanelWithSeparator _tableLayoutPanel;
	    private Panel               _separatorPanel;
	    private TextBox             _sourceNndFilterLabelTextBox;
	    private MaskedTextBox       _sourceNndFilterMaskedTextBox;
	    private Button              _resetSourceNndFilterButton;

	    protected override void InitUI()
	    {
		    base.InitUI();

			this.SuspendLayout();

			_infoExpander = new Expander
			{
				Dock = DockStyle.Fill,
				Header = "Настройки инфо-фильтра"
			};

		    _separatorPanel = new Panel
		    {
			    Dock = DockStyle.Fill,
				Cursor = Cursors.SizeWE,
			    Margin = new Padding(1, 0, 1, 0)
		    };

		    // Four columns: the label at 50%, a 4-pixel column for the separator panel, the value
		    // box at 50%, and a 21-pixel column that fits the 20-pixel reset button.
		    _tableLayoutPanel = new TableLayoutPanelWithSeparator
		    {
			    Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right,
			    AutoSize = true,
			    AutoSizeMode = AutoSizeMode.GrowAndShrink,
			    ColumnCount = 4,
			    ColumnStyles =
			    {
				    new ColumnStyle(SizeType.Percent, 50F),
				    new ColumnStyle(SizeType.Absolute, 4F),
				    new ColumnStyle(SizeType.Percent, 50F),
				    new ColumnStyle(SizeType.Absolute, 21F)
			    },
			    FirstColumnMinWidth = 10F,
			    RowCount = 1,
			    RowStyles =
			    {
				    new RowStyle(SizeType.Absolute, 21F)
			    },
			    SecondColumnMinWidth = 10F
		    };

			_sourceNndFilterLabelTextBox = new TextBox
			{
				Dock = DockStyle.Fill,
				Name = "SourceNndFilterLabelTextBox",
				Margin = new Padding(0),
				Padding = new Padding(0),
				ReadOnly = true,
				Text = "Источник NND"
			};

		    // Mask "&&" requires exactly two characters, and AsciiOnly limits them to ASCII.
		    // Non-hex letters can still be entered, so the TextChanged handler has to reject them.
		    _sourceNndFilterMaskedTextBox = new MaskedTextBox
		    {
			    AllowPromptAsInput = true,
				AsciiOnly = true,
			    CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
			    Dock = DockStyle.Fill,
				InsertKeyMode = InsertKeyMode.Overwrite,
			    Name = "SourceNndFilterMaskedTextBox",
			    Margin = new Padding(0),
				Mask = new string('&', 2),
			    Padding = new Padding(0),
			    TextAlign = HorizontalAlignment.Center
		    };

		    _resetSourceNndFilterButton = new Button
		    {
			    Margin = new Padding(0),
				Size = new Size(20, 20),
			    Padding = new Padding(0),
			    Text = "x",
			    TextAlign = ContentAlignment.MiddleCenter
		    };

			_tableLayoutPanel.SuspendLayout();

		    _tableLayoutPanel.Controls.Add(_separatorPanel, 1, 0);
		    _tableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
		    _tableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
		    _tableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);

			_infoExpander.SuspendLayout();

			_infoExpander.Content.Controls.Add(_tableLayoutPanel);

			// The two-argument Add places the expander at column 0, row 1 of this component's own
			// layout grid.
			Controls.Add(_infoExpander, 0, 1);

			_tableLayoutPanel.ResumeLayout(false);
		    _tableLayoutPanel.PerformLayout();

			_infoExpander.ResumeLayout(false);
			_infoExpander.PerformLayout();

			this.ResumeLayout(false);
			this.PerformLayout();
		}

	    protected override void SetUI()
		{
			base.SetUI();

		    this.SuspendLayout();

		    _infoExpander.SuspendLayout();

		    _tableLayoutPanel.SuspendLayout();

		    // The model value is shown as two uppercase hex digits, so SourceNnd 10 becomes "0A".
		    // Assigning Text raises TextChanged, which parses "0A" back to 10 and keeps the filter
		    // enabled, so the round trip leaves the model unchanged. "XX" likewise leaves it
		    // disabled.
		    _sourceNndFilterMaskedTextBox.Text = ((InfoFilter) Filter).EnabledSourceNnd
				? ((InfoFilter) Filter).SourceNnd.ToString("X2")
				: "XX";
		    _sourceNndFilterMaskedTextBox.Enabled = true;

		    _tableLayoutPanel.ResumeLayout();
		    _infoExpander.ResumeLayout();
		    this.ResumeLayout();
		}

	    protected override void ResetUI()
		{
			base.ResetUI();

			this.SuspendLayout();

			_infoExpander.SuspendLayout();

		    _tableLayoutPanel.SuspendLayout();

		    // Writing "XX" also goes through TextChanged. It disables the filter if one is
		    // attached; otherwise the handler returns early.
		    _sourceNndFilterMaskedTextBox.Text = "XX";
			_sourceNndFilterMaskedTextBox.Enabled = false;

			_tableLayoutPanel.ResumeLayout();
		    _infoExpander.ResumeLayout();
			this.ResumeLayout();
		}

		protected override void InitEvents()
		{
			base.InitEvents();

			_infoExpander.Resize							+= InfoExpanderOnResize;
			_resetSourceNndFilterButton.Click				+= ResetSourceNndFilterButtonOnClick;
			_sourceNndFilterMaskedTextBox.KeyPress			+= MaskedTextBoxKeyPress;
			_sourceNndFilterMaskedTextBox.LostFocus			+= MaskedTextBoxLostFocus;
			_sourceNndFilterMaskedTextBox.TextChanged		+= SourceNndFilterMaskedTextBoxOnTextChanged;
		}

	    private void InfoExpanderOnResize(object sender, EventArgs e)
	    {
		    // AutoSize is switched off so the explicit width takes effect, then switched back on
		    // so the height still tracks the content. For example, content 300 pixels wide gives a
		    // 280-pixel table.
		    _tableLayoutPanel.AutoSize = false;
		    _tableLayoutPanel.Width = _infoExpander.Content.Width - 20;
		    _tableLayoutPanel.AutoSize = true;
	    }

	    private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
	    {
		    // Clears the value the same way ResetUI does, so TextChanged turns the filter off. The
		    // box stays enabled for new input.
		    _sourceNndFilterMaskedTextBox.Text = "XX";
	    }

		/// <summary>
		/// Keeps the model in step with the box. "XX" and "" disable the filter. Any other text
		/// enables it and is parsed as base-16 with each 'X' replaced by '0', so "X5" becomes 0x05.
		/// Text that does not parse as hex disables the filter.
		/// </summary>
		private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
		{
			if (Filter == null)
				return;

			if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "")
			{
				// If parsing throws, SourceNnd keeps its previous value and only the flag is
				// cleared, so "G1" disables the filter without changing the stored byte. Two hex
				// digits reach at most 0xFF, so the result always fits in a byte.
				try
				{
					((InfoFilter) Filter).SourceNnd = Convert.ToByte(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), 16);
					((InfoFilter) Filter).EnabledSourceNnd = true;
				}
				catch (FormatException)
				{
					((InfoFilter) Filter).EnabledSourceNnd = false;
				}
			}
			else
			{
				((InfoFilter) Filter).EnabledSourceNnd = false;
			}
		}
	}
}
