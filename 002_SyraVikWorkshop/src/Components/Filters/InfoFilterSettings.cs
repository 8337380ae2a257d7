/*
 * Builds a compact one-row editor for an info filter's source NND byte. InitializeComponent lays
 * it out in code and InitEvents wires it, and the constructor calls them in that order. SetUI
 * copies the filter's value into the box as two hex digits and enables editing. ResetUI shows "XX"
 * and disables both the box and the reset button. Text changes, typed or set in code, are parsed
 * back into the filter by the TextChanged handler.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components.Filters
{
    public class InfoFilterSettings : FilterSettings
    {
	    public InfoFilterSettings()
        {
            InitializeComponent();
            // This must come after InitializeComponent, because it subscribes to controls that
            // InitializeComponent creates.
            InitEvents();
        }

		protected override void ResetUI()
		{
			SuspendLayout();
			TableLayoutPanel.SuspendLayout();
			
			base.ResetUI();

			_sourceNndFilterMaskedTextBox.Text = "XX";
			_sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = false;

			TableLayoutPanel.ResumeLayout(false);
			TableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
		protected override void SetUI()
		{
			SuspendLayout();
			TableLayoutPanel.SuspendLayout();
			
			base.SetUI();

			// SourceNnd 171 shows as "AB". Setting Text triggers TextChanged, which parses it back
			// to the same value.
			_sourceNndFilterMaskedTextBox.Text = ((InfoFilter)filter).EnabledSourceNnd
				? ((InfoFilter) filter).SourceNnd.ToString("X2")
				: "XX";
			_sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = true;

			TableLayoutPanel.ResumeLayout(false);
			TableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}

        private void InitEvents()
        {
	        _sourceNndFilterMaskedTextBox.KeyPress		+= MaskedTextBoxKeyPress;
	        _sourceNndFilterMaskedTextBox.LostFocus		+= MaskedTextBoxLostFocus;
	        _sourceNndFilterMaskedTextBox.TextChanged	+= SourceNndFilterMaskedTextBoxOnTextChanged;

			_resetSourceNndFilterButton.Click			+= ResetSourceNndFilterButtonOnClick;
        }

		private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
		{
			_sourceNndFilterMaskedTextBox.Text = "XX";
		}

		private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
		{
			if (filter == null)
				return;

			// "XX" or empty disables the filter. Other text is read as hex with 'X' treated as
			// '0', so "1X" becomes 0x10. A non-hex character disables it too.
			byte sourceNnd;
			// TryParse leaves SourceNnd untouched on failure, so the last valid byte is kept while
			// the filter is disabled.
			if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
				byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
			{
				((InfoFilter)filter).EnabledSourceNnd = true;
				((InfoFilter)filter).SourceNnd = sourceNnd;
			}
			else
			{
				((InfoFilter)filter).EnabledSourceNnd = false;
			}
		}

		#region InitializateUI
        /// <summary>
        /// Column 1 is left empty for the separator chosen by SetSeparator(1). The 21-pixel last
        /// column holds the 20-pixel reset button. This control grows and shrinks to fit the table.
        /// </summary>
        private void InitializeComponent()
        {
			SuspendLayout();

			TableLayoutPanel				= new TableLayoutPanelWithSeparator();
			_sourceNndFilterLabelTextBox	= new TextBox();
			_sourceNndFilterMaskedTextBox	= new MaskedTextBox();
			_resetSourceNndFilterButton		= new Button();

			// tableLayoutPanel
			TableLayoutPanel.Anchor = ((AnchorStyles) ((AnchorStyles.Top | AnchorStyles.Left)
			                                           | AnchorStyles.Right));
			TableLayoutPanel.ColumnCount					= 4;
			TableLayoutPanel.ColumnStyles					.Add(new ColumnStyle(SizeType.Percent, 50F));
			TableLayoutPanel.ColumnStyles					.Add(new ColumnStyle(SizeType.Absolute, 4F));
			TableLayoutPanel.ColumnStyles					.Add(new ColumnStyle(SizeType.Percent, 50F));
			TableLayoutPanel.ColumnStyles					.Add(new ColumnStyle(SizeType.Absolute, 21F));
			TableLayoutPanel.FirstColumnMinWidth			= 10F;
			TableLayoutPanel.Margin							= new Padding(0);
			TableLayoutPanel.MinimumSize					= new Size(50, 25);
			TableLayoutPanel.RowCount						= 1;
			TableLayoutPanel.RowStyles						.Add(new RowStyle(SizeType.Absolute, 21F));
			TableLayoutPanel.SecondColumnMinWidth			= 10F;
			TableLayoutPanel.SetSeparator(1);
			// sourceNndFilterLabelTextBox
			_sourceNndFilterLabelTextBox.BorderStyle		= BorderStyle.FixedSingle;
			_sourceNndFilterLabelTextBox.Dock				= DockStyle.Fill;
			_sourceNndFilterLabelTextBox.Margin				= new Padding(0);
			_sourceNndFilterLabelTextBox.Name				= "SourceNndFilterLabelTextBox";
			_sourceNndFilterLabelTextBox.ReadOnly			= true;
			_sourceNndFilterLabelTextBox.Text				= "Источник NND";
			// sourceNndFilterMaskedTextBox
			_sourceNndFilterMaskedTextBox.AllowPromptAsInput	= true;
			_sourceNndFilterMaskedTextBox.AsciiOnly				= true;
			_sourceNndFilterMaskedTextBox.BorderStyle			= BorderStyle.FixedSingle;
			_sourceNndFilterMaskedTextBox.CutCopyMaskFormat		= MaskFormat.ExcludePromptAndLiterals;
			_sourceNndFilterMaskedTextBox.Dock					= DockStyle.Fill;
			_sourceNndFilterMaskedTextBox.InsertKeyMode			= InsertKeyMode.Overwrite;
			_sourceNndFilterMaskedTextBox.Margin				= new Padding(0);
			_sourceNndFilterMaskedTextBox.Mask					= new string('&', 2);
			_sourceNndFilterMaskedTextBox.Name					= "SourceNndFilterMaskedTextBox";
			_sourceNndFilterMaskedTextBox.TextAlign				= HorizontalAlignment.Center;
			// resetSourceNndFilterButton
			_resetSourceNndFilterButton.Margin					= new Padding(0);
			_resetSourceNndFilterButton.Name					= "ResetSourceNndFilterButton";
			_resetSourceNndFilterButton.Padding					= new Padding(0);
			_resetSourceNndFilterButton.Size					= new Size(20, 20);
			_resetSourceNndFilterButton.Text					= "x";
			_resetSourceNndFilterButton.TextAlign				= ContentAlignment.MiddleCenter;


			TableLayoutPanel.SuspendLayout();

			TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
			TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
			TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);
			TableLayoutPanel.Size = new Size(200, 100);

			AutoSize			= true;
			AutoSizeMode		= AutoSizeMode.GrowAndShrink;
			Controls.Add(TableLayoutPanel);
			DoubleBuffered		= true;
			Name				= nameof(InfoFilterSettings);

			TableLayoutPanel.ResumeLayout(false);
			TableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
		#endregion

		private TextBox             _sourceNndFilterLabelTextBox;
		private MaskedTextBox       _sourceNndFilterMaskedTextBox;
		private Button              _resetSourceNndFilterButton;
    }
}
