/*
 * Edits the three byte-valued tests of a FileFilter (message type, source NND and target NND)
 * through two-character hex boxes set beside read-only labels inside an expander. InitUI builds
 * the controls and InitEvents wires them, so InitEvents needs InitUI to have run first. SetUI
 * writes the filter's values into the boxes as two hex digits, or "XX" for a disabled test, and
 * enables the editors. ResetUI fills every box with "XX" and disables them. Each text change is
 * parsed straight back into the filter, so the boxes and the FileFilter stay in step while the
 * user edits.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters {
	/// <summary>
	/// Works on the inherited Filter, which every cast here treats as a FileFilter; a direct cast
	/// of any other filter type throws InvalidCastException.
	/// </summary>
	public sealed class FileFilterSettingComponent : FilterSettingBaseComponent {
		#region Components

		/// <summary>
		/// Holds the table in its Content panel, and its Resize event drives the table's width.
		/// </summary>
		private Expander _fileExpander;

		/// <summary>
		/// Has four columns (labels, separator, hex boxes, reset buttons) and three rows, one per
		/// filter test.
		/// </summary>
		private TableLayoutPanelWithSeparator _tableLayoutPanel;
		/// <summary>
		/// Sits in column 1 and spans all three rows, dividing the label column from the edit
		/// column.
		/// </summary>
		private Panel _separatorPanel;

		#region MessageTypeFilterKey

		private TextBox _messageTypeFilterLabelTextBox;
		/// <summary>
		/// Its text is the only input for EnabledMessageType and MessageType; every change is
		/// parsed back into the filter.
		/// </summary>
		private MaskedTextBox _messageTypeFilterMaskedTextBox;
		/// <summary>
		/// Writes "XX" into the box, which through TextChanged turns the message type test off.
		/// </summary>
		private Button _resetMessageTypeFilterButton;

		#endregion

		#region SourceNndFilterKey

		private TextBox _sourceNndFilterLabelTextBox;
		/// <summary>
		/// Feeds EnabledSourceNnd and SourceNnd in the same way as the message type box.
		/// </summary>
		private MaskedTextBox _sourceNndFilterMaskedTextBox;
		private Button _resetSourceNndFilterButton;

		#endregion

		#region TargetNndFilterKey

		private TextBox _targetNndFilterLabelTextBox;
		/// <summary>
		/// Feeds EnabledTargetNnd and TargetNnd in the same way as the message type box.
		/// </summary>
		private MaskedTextBox _targetNndFilterMaskedTextBox;
		private Button _resetTargetNndFilterButton;

		#endregion

		#endregion

		#region Methods

		/// <summary>
		/// Builds every control with layout suspended, then adds the expander to this component at
		/// column 0, row 1. The fields it assigns are used by InitEvents, SetUI and ResetUI.
		/// </summary>
		protected override void InitUI() {
			base.InitUI();

			SuspendLayout();

			_fileExpander=new Expander {Dock=DockStyle.Fill,Header="Настройка файла фильтра"};

			_separatorPanel=new Panel {Dock=DockStyle.Fill,Cursor=Cursors.SizeWE,Margin=new Padding(1,0,1,0)};

			// The two percent columns share whatever width is left after the fixed 4 px and 21 px
			// columns. For a 280 px table, each gets (280 − 25) / 2 = 127.5 px.
			_tableLayoutPanel=new TableLayoutPanelWithSeparator
			                  {
				                  Anchor=AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right,
				                  AutoSize=true,
				                  AutoSizeMode=AutoSizeMode.GrowAndShrink,
				                  ColumnCount=4,
				                  ColumnStyles={
				                               	new ColumnStyle(SizeType.Percent,50f),
				                               	new ColumnStyle(SizeType.Absolute,4f),
				                               	new ColumnStyle(SizeType.Percent,50f),
				                               	new ColumnStyle(SizeType.Absolute,21f)
				                               },
				                  FirstColumnMinWidth=10,
				                  RowCount=3,
				                  RowStyles={
				                            	new RowStyle(SizeType.Absolute,21f),
				                            	new RowStyle(SizeType.Absolute,21f),
				                            	new RowStyle(SizeType.Absolute,21f)
				                            },
				                  SecondColumnMinWidth=10
			                  };

			_messageTypeFilterLabelTextBox=new TextBox
			                               {
				                               Dock=DockStyle.Fill,
				                               Name="MessageTypeFilterLabelTextBox",
				                               Margin=new Padding(0),
				                               Padding=new Padding(0),
				                               ReadOnly=true,
				                               Text="Тип сообщения"
			                               };

			// Mask "&&" requires exactly two characters of any kind, and AsciiOnly limits them to
			// ASCII. Overwrite mode lets typing replace the "XX" placeholder in place, and a copy
			// leaves out prompt characters.
			_messageTypeFilterMaskedTextBox=new MaskedTextBox
			                                {
				                                AllowPromptAsInput=true,
				                                AsciiOnly=true,
				                                CutCopyMaskFormat=MaskFormat.ExcludePromptAndLiterals,
				                                Dock=DockStyle.Fill,
				                                InsertKeyMode=InsertKeyMode.Overwrite,
				                                Name="MessageTypeFilterMaskedTextBox",
				                                Margin=new Padding(0),
				                                Mask="&&",
				                                Padding=new Padding(0),
				                                TextAlign=HorizontalAlignment.Center
			                                };

			// At 20×20 the button fits inside the 21 px column and 21 px row with zero margin.
			_resetMessageTypeFilterButton=new Button
			                              {
				                              Margin=new Padding(0),
				                              Size=new Size(20,20),
				                              Padding=new Padding(0),
				                              Text="x",
				                              TextAlign=ContentAlignment.MiddleCenter
			                              };

			_sourceNndFilterLabelTextBox=new TextBox
			                             {
				                             Dock=DockStyle.Fill,
				                             Name="SourceNndFilterLabelTextBox",
				                             Margin=new Padding(0),
				                             Padding=new Padding(0),
				                             ReadOnly=true,
				                             Text="Источник NND"
			                             };

			_sourceNndFilterMaskedTextBox=new MaskedTextBox
			                              {
				                              AllowPromptAsInput=true,
				                              AsciiOnly=true,
				                              CutCopyMaskFormat=MaskFormat.ExcludePromptAndLiterals,
				                              Dock=DockStyle.Fill,
				                              InsertKeyMode=InsertKeyMode.Overwrite,
				                              Name="SourceNndFilterMaskedTextBox",
				                              Margin=new Padding(0),
				                              Mask="&&",
				                              Padding=new Padding(0),
				                              TextAlign=HorizontalAlignment.Center
			                              };

			_resetSourceNndFilterButton=new Button
			                            {
				                            Margin=new Padding(0),
				                            Size=new Size(20,20),
				                            Padding=new Padding(0),
				                            Text="x",
				                            TextAlign=ContentAlignment.MiddleCenter
			                            };

			_targetNndFilterLabelTextBox=new TextBox
			                             {
				                             Dock=DockStyle.Fill,
				                             Name="TargetNndFilterLabelTextBox",
				                             Margin=new Padding(0),
				                             Padding=new Padding(0),
				                             ReadOnly=true,
				                             Text="Целевой NND"
			                             };

			_targetNndFilterMaskedTextBox=new MaskedTextBox
			                              {
				                              AllowPromptAsInput=true,
				                              AsciiOnly=true,
				                              CutCopyMaskFormat=MaskFormat.ExcludePromptAndLiterals,
				                              Dock=DockStyle.Fill,
				                              InsertKeyMode=InsertKeyMode.Overwrite,
				                              Name="TargetNndFilterMaskedTextBox",
				                              Margin=new Padding(0),
				                              Mask="&&",
				                              Padding=new Padding(0),
				                              TextAlign=HorizontalAlignment.Center
			                              };

			_resetTargetNndFilterButton=new Button
			                            {
				                            Margin=new Padding(0),
				                            Size=new Size(20,20),
				                            Padding=new Padding(0),
				                            Text="x",
				                            TextAlign=ContentAlignment.MiddleCenter
			                            };

			_tableLayoutPanel.SuspendLayout();

			// The separator is added before SetRowSpan, because a row span can only be set on a
			// control that is already in the table.
			_tableLayoutPanel.Controls.Add(_separatorPanel,1,0);

			_tableLayoutPanel.Controls.Add(_messageTypeFilterLabelTextBox,0,0);
			_tableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox,0,1);
			_tableLayoutPanel.Controls.Add(_targetNndFilterLabelTextBox,0,2);

			_tableLayoutPanel.Controls.Add(_messageTypeFilterMaskedTextBox,2,0);
			_tableLayoutPanel.Controls.Add(_resetMessageTypeFilterButton,3,0);
			_tableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox,2,1);
			_tableLayoutPanel.Controls.Add(_resetSourceNndFilterButton,3,1);
			_tableLayoutPanel.Controls.Add(_targetNndFilterMaskedTextBox,2,2);
			_tableLayoutPanel.Controls.Add(_resetTargetNndFilterButton,3,2);

			_tableLayoutPanel.SetRowSpan(_separatorPanel,3);

			// Runs before the table is placed in the expander, so the starting width comes from
			// the expander content's current width.
			ChangeWidthTableLayoutPanel();

			_fileExpander.SuspendLayout();

			_fileExpander.Content.Controls.Add(_tableLayoutPanel);

			Controls.Add(_fileExpander,0,1);

			// Each container resumes without an immediate layout, then PerformLayout applies all
			// the queued changes in a single pass.
			_tableLayoutPanel.ResumeLayout(false);
			_tableLayoutPanel.PerformLayout();

			_fileExpander.ResumeLayout(false);
			_fileExpander.PerformLayout();

			ResumeLayout(false);

			PerformLayout();
		}

		/// <summary>
		/// Needs InitUI to have created every control first, since it attaches handlers straight to
		/// those fields.
		/// </summary>
		protected override void InitEvents() {
			base.InitEvents();

			_fileExpander.Resize+=FileExpanderOnResize;

			_resetMessageTypeFilterButton.Click+=ResetMessageTypeFilterButtonOnClick;
			_resetSourceNndFilterButton.Click+=ResetSourceNndFilterButtonOnClick;
			_resetTargetNndFilterButton.Click+=ResetTargetNndFilterButtonOnClick;

			_messageTypeFilterMaskedTextBox.KeyPress+=MaskedTextBoxKeyPress;
			_sourceNndFilterMaskedTextBox.KeyPress+=MaskedTextBoxKeyPress;
			_targetNndFilterMaskedTextBox.KeyPress+=MaskedTextBoxKeyPress;

			_messageTypeFilterMaskedTextBox.LostFocus+=MaskedTextBoxLostFocus;
			_sourceNndFilterMaskedTextBox.LostFocus+=MaskedTextBoxLostFocus;
			_targetNndFilterMaskedTextBox.LostFocus+=MaskedTextBoxLostFocus;

			// TextChanged also fires when SetUI, ResetUI or a reset button assigns Text, so every
			// such assignment writes into the filter as well.
			_messageTypeFilterMaskedTextBox.TextChanged+=MessageTypeFilterMaskedTextBoxOnTextChanged;
			_sourceNndFilterMaskedTextBox.TextChanged+=SourceNndFilterMaskedTextBoxOnTextChanged;
			_targetNndFilterMaskedTextBox.TextChanged+=TargetNndFilterMaskedTextBoxOnTextChanged;
		}

		/// <summary>
		/// Loads the filter into the boxes and enables them. Setting each Text also re-runs that
		/// box's TextChanged handler, which writes the same value back into the filter.
		/// </summary>
		protected override void SetUI() {
			base.SetUI();

			SuspendLayout();

			_fileExpander.SuspendLayout();
			_tableLayoutPanel.SuspendLayout();

			// "X2" gives two upper-case hex digits. For example, an enabled MessageType of 10
			// shows "0A", which the handler parses back to 10 with the test still on; a disabled
			// test shows "XX" and stays off.
			_messageTypeFilterMaskedTextBox.Text=((FileFilter)Filter).EnabledMessageType?
			                                     ((FileFilter)Filter).MessageType.ToString("X2"):"XX";

			_sourceNndFilterMaskedTextBox.Text=((FileFilter)Filter).EnabledSourceNnd?
			                                   ((FileFilter)Filter).SourceNnd.ToString("X2"):"XX";

			_targetNndFilterMaskedTextBox.Text=((FileFilter)Filter).EnabledTargetNnd?
			                                   ((FileFilter)Filter).TargetNnd.ToString("X2"):"XX";
			// Re-enables the editors that ResetUI disables.
			_resetMessageTypeFilterButton.Enabled=_messageTypeFilterMaskedTextBox.Enabled=true;
			_resetSourceNndFilterButton.Enabled=_sourceNndFilterMaskedTextBox.Enabled=true;
			_resetTargetNndFilterButton.Enabled=_targetNndFilterMaskedTextBox.Enabled=true;

			_tableLayoutPanel.ResumeLayout();
			_fileExpander.ResumeLayout();

			ResumeLayout();
		}

		/// <summary>
		/// Shows placeholders and disables editing. If Filter is set when this runs, the "XX"
		/// assignments reach the TextChanged handlers and turn all three tests off.
		/// </summary>
		protected override void ResetUI() {
			base.ResetUI();

			SuspendLayout();

			_fileExpander.SuspendLayout();
			_tableLayoutPanel.SuspendLayout();

			_messageTypeFilterMaskedTextBox.Text=_sourceNndFilterMaskedTextBox.Text=_targetNndFilterMaskedTextBox.Text="XX";

			_resetMessageTypeFilterButton.Enabled=_messageTypeFilterMaskedTextBox.Enabled=false;
			_resetSourceNndFilterButton.Enabled=_sourceNndFilterMaskedTextBox.Enabled=false;
			_resetTargetNndFilterButton.Enabled=_targetNndFilterMaskedTextBox.Enabled=false;

			_tableLayoutPanel.ResumeLayout();
			_fileExpander.ResumeLayout();

			ResumeLayout();
		}

		/// <summary>
		/// AutoSize is switched off around the assignment so the explicit width takes effect, then
		/// switched back on. The 20 px subtraction keeps the table narrower than the content: a 300
		/// px content gives a 280 px table.
		/// </summary>
		private void ChangeWidthTableLayoutPanel() {
			_tableLayoutPanel.AutoSize=false;

			_tableLayoutPanel.Width=_fileExpander.Content.Width-20;

			_tableLayoutPanel.AutoSize=true;
		}

		/// <summary>
		/// Keeps the table's width tied to the expander whenever the expander changes size.
		/// </summary>
		private void FileExpanderOnResize(object sender,EventArgs e) {
			ChangeWidthTableLayoutPanel();
		}

		/// <summary>
		/// Writes the placeholder that the TextChanged handler reads as "test off".
		/// </summary>
		private void ResetMessageTypeFilterButtonOnClick(object sender,EventArgs e) {
			_messageTypeFilterMaskedTextBox.Text="XX";
		}
		private void ResetSourceNndFilterButtonOnClick(object sender,EventArgs e) {
			_sourceNndFilterMaskedTextBox.Text="XX";
		}
		private void ResetTargetNndFilterButtonOnClick(object sender,EventArgs e) {
			_targetNndFilterMaskedTextBox.Text="XX";
		}

		private void MessageTypeFilterMaskedTextBoxOnTextChanged(object sender,EventArgs e) {
			// Skips parsing when no filter is attached, so text changes made before a filter is
			// set do nothing.
			if(Filter==null) return;

			// "XX" and an empty box both mean "match anything" and turn the message type test off.
			// Any other text is read as base-16 with each 'X' taken as 0, so a half-typed "7X"
			// becomes 0x70 and enables the test. Two mask characters keep the value within
			// 0x00–0xFF, so the parse does not overflow a byte. A non-hex character such as 'G'
			// turns the test off.
			byte messageType;
			if(_messageTypeFilterMaskedTextBox.Text!="XX"&&_messageTypeFilterMaskedTextBox.Text!=""&&
				byte.TryParse(_messageTypeFilterMaskedTextBox.Text.Replace('X','0'),NumberStyles.HexNumber,CultureInfo.InvariantCulture,out messageType)) {
				((FileFilter)Filter).EnabledMessageType=true;
				((FileFilter)Filter).MessageType=messageType;
			} else {
				((FileFilter)Filter).EnabledMessageType=false;
			}
		}
		/// <summary>
		/// Applies the same parse rules as the message type handler, but writes EnabledSourceNnd
		/// and SourceNnd.
		/// </summary>
		private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender,EventArgs e) {
			if(Filter==null) return;

			byte sourceNnd;
			if(_sourceNndFilterMaskedTextBox.Text!="XX"&&_sourceNndFilterMaskedTextBox.Text!=""&&
				byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X','0'),NumberStyles.HexNumber,CultureInfo.InvariantCulture,out sourceNnd)) {
				((FileFilter)Filter).EnabledSourceNnd=true;
				((FileFilter)Filter).SourceNnd=sourceNnd;
			} else {
				((FileFilter)Filter).EnabledSourceNnd=false;
			}
		}
		/// <summary>
		/// Applies the same parse rules as the message type handler, but writes EnabledTargetNnd
		/// and TargetNnd.
		/// </summary>
		private void TargetNndFilterMaskedTextBoxOnTextChanged(object sender,EventArgs e) {
			if(Filter==null) return;

			byte targetNnd;
			if(_targetNndFilterMaskedTextBox.Text!="XX"&&_targetNndFilterMaskedTextBox.Text!=""&&
				byte.TryParse(_targetNndFilterMaskedTextBox.Text.Replace('X','0'),NumberStyles.HexNumber,CultureInfo.InvariantCulture,out targetNnd)) {
				((FileFilter)Filter).EnabledTargetNnd=true;
				((FileFilter)Filter).TargetNnd=targetNnd;
			} else {
				((FileFilter)Filter).EnabledTargetNnd=false;
			}
		}

		#endregion
	}
}
