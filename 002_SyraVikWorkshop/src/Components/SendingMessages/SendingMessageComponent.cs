/*
 * Edits one SendMessage in a table of hex masked boxes, numeric fields and check boxes, and saves
 * its changes through a SendMessageRepository. Initialize wires the control handlers, and each
 * handler copies its control's value into the bound message. Set binds a message, fills the
 * controls and subscribes to the message's PropertyChanged. Every property change then goes to the
 * repository's Edit. Reset unsubscribes, clears the binding and disables the panel with default
 * values.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using SyraVik.Workshop.Repositories;
using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.Components.SendingMessages
{
	public class SendingMessageComponent : Panel
	{
		#region Поля

		/// <summary>
		/// This guard makes Initialize run once, so a later call with another repository is ignored
		/// and the first repository stays.
		/// </summary>
		private Boolean _isInitialized;
		private SendMessageRepository _repository;

		/// <summary>
		/// Null means no message is bound; every control handler checks this, so the defaults
		/// written by ResetUI are not copied anywhere.
		/// </summary>
		private SendMessage _message;

		#region Управляющие

		private TableLayoutPanelWithSeparator _tableLayoutPanel;

		private TextBox               _identifierSendingMessageLabelTextBox;
		private MaskedTextBox         _identifierSendingMessageMaskedTextBox;
		private TextBox               _dataSendingMessageLabelTextBox;
		private MaskedTextBox         _dataSendingMessageMaskedTextBox;
		private TextBox               _numberCanSendingMessageLabelTextBox;
		private NumericUpDown         _numberCanSendingMessageNumericUpDown;
		private TextBox               _enabledSendingMessageLabelTextBox;
		private CheckBox              _enabledSendingMessageCheckBox;
		private TextBox               _gatewaySendingMessageLabelTextBox;
		private CheckBox              _gatewaySendingMessageCheckBox;
		private TextBox               _periodSendingMessageLabelTextBox;
		private NumericUpDown         _periodSendingMessageNumericUpDown;
		private TextBox               _countSendingMessageLabelTextBox;
		private NumericUpDown         _countSendingMessageNumericUpDown;

		#endregion

		#endregion

		#region Конструкторы

		public SendingMessageComponent() { InitializeComponent(); }

		public SendingMessageComponent(SendMessageRepository repository) : this() { Initialize(repository); }

		#endregion

		#region Методы

		/// <summary>
		/// Handlers are attached here rather than in the constructor, so after the parameterless
		/// constructor alone, control edits reach no message until this is called.
		/// </summary>
		public void Initialize(SendMessageRepository repository)
		{
			if (_isInitialized)
				return;

			_repository = repository;

			InitializeEvents();

			_isInitialized = true;
		}

		/// <summary>
		/// Unsubscribing before clearing stops the old message from sending further edits to the
		/// repository.
		/// </summary>
		public void Reset()
		{
			if (_message != null)
				_message.PropertyChanged -= MessageOnPropertyChanged;

			_message = null;

			ResetUI();
		}

		/// <summary>
		/// A null message throws ArgumentNullException. _message is set before SetUI, so the
		/// handlers fired by filling the controls write those same values back. Subscribing only
		/// afterwards keeps any PropertyChanged raised during filling from reaching the repository.
		/// </summary>
		public void Set(SendMessage message)
		{
			_message = message ?? throw new ArgumentNullException(nameof(message));

			SetUI();

			_message.PropertyChanged += MessageOnPropertyChanged;
		}

		private void InitializeEvents()
		{
			_identifierSendingMessageMaskedTextBox.KeyPress           += MaskedTextBoxKeyPress;
			_dataSendingMessageMaskedTextBox.KeyPress                 += MaskedTextBoxKeyPress;

			_identifierSendingMessageMaskedTextBox.TextChanged += IdentifierSendingMessageMaskedTextBoxOnTextChanged;
			_dataSendingMessageMaskedTextBox.TextChanged       += DataSendingMessageMaskedTextBoxOnTextChanged;

			_enabledSendingMessageCheckBox.CheckedChanged += EnabledSendingMessageCheckBoxOnCheckedChanged;

			_numberCanSendingMessageNumericUpDown.ValueChanged += NumberCanSendingMessageNumericUpDownOnValueChanged;
			_gatewaySendingMessageCheckBox.CheckedChanged      += GatewaySendingMessageCheckBoxOnCheckedChanged;
			_periodSendingMessageNumericUpDown.ValueChanged    += PeriodSendingMessageNumericUpDownOnValueChanged;
			_countSendingMessageNumericUpDown.ValueChanged     += CountSendingMessageNumericUpDownOnValueChanged;
		}

		#region UI

		private void ResetUI()
		{
			SuspendLayout();

			                                    // Disabling the whole panel makes every child
			                                    // control read-only while no message is bound.
			                                    Enabled       = false;

			_identifierSendingMessageMaskedTextBox.Text                          = "00 00 00 00";
			_dataSendingMessageMaskedTextBox.Text                                = "00 00 00 00 00 00 00 00";
			_numberCanSendingMessageNumericUpDown.Value                          = 1;
			_periodSendingMessageNumericUpDown.Value                             = 0;
			_countSendingMessageNumericUpDown.Value                              = 0;
			_gatewaySendingMessageCheckBox.Checked                               = false;
			_enabledSendingMessageCheckBox.Checked                               = false;

			ResumeLayout(false);
			PerformLayout();
		}

		private void SetUI()
		{
			SuspendLayout();

			Enabled = true;

			// For example, Id 0x1A2B formats as "00001A2B" and fills the mask as "00 00 1A 2B".
			// Data uses 16 digits for its 8 pairs.
			_identifierSendingMessageMaskedTextBox.Text                          = _message.Id.ToString("X8");
			_dataSendingMessageMaskedTextBox.Text                                = _message.Data.ToString("X16");
			// The message stores a zero-based number that is shown one-based, so 0 displays as 1.
			// This matches the control range 1 to 256.
			_numberCanSendingMessageNumericUpDown.Value                          = _message.NumberCan + 1;
			_periodSendingMessageNumericUpDown.Value                             = _message.Period;
			_countSendingMessageNumericUpDown.Value                              = _message.Count;
			_gatewaySendingMessageCheckBox.Checked                               = _message.GateWay;
			_enabledSendingMessageCheckBox.Checked                               = _message.Enabled;

			ResumeLayout(false);
			PerformLayout();
		}

		#endregion

		#region Фильтры подключений

		private void CountSendingMessageNumericUpDownOnValueChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			_message.Count = (Int32)_countSendingMessageNumericUpDown.Value;
		}

		private void DataSendingMessageMaskedTextBoxOnTextChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			// Mask spaces are removed before parsing as base 16; a partly filled mask leaves
			// prompt characters that this parse cannot read, so it is skipped until complete.
			if (!_dataSendingMessageMaskedTextBox.MaskCompleted)
				return;

			// For example, "00 00 00 00 00 00 01 FF" becomes "00000000000001FF", which parses to
			// 511.
			_message.Data = Convert.ToUInt64(_dataSendingMessageMaskedTextBox.Text.Replace(" ", ""), 16);
		}

		private void EnabledSendingMessageCheckBoxOnCheckedChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			_message.Enabled = _enabledSendingMessageCheckBox.Checked;
		}

		private void GatewaySendingMessageCheckBoxOnCheckedChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			_message.GateWay = _gatewaySendingMessageCheckBox.Checked;
		}

		private void IdentifierSendingMessageMaskedTextBoxOnTextChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			// The same completion rule as for the data box applies here, because prompt characters
			// cannot be parsed as hex.
			if (!_identifierSendingMessageMaskedTextBox.MaskCompleted)
				return;

			// For example, "00 00 1A 2B" becomes "00001A2B", which parses to 6699.
			_message.Id = Convert.ToUInt32(_identifierSendingMessageMaskedTextBox.Text.Replace(" ", ""), 16);
		}

		/// <summary>
		/// Shared by both hex boxes. Digits and a-f/A-F pass through, with lower case raised so
		/// typed text matches the upper-case X8/X16 output. Any other character is marked handled
		/// and zeroed, so the mask never receives it.
		/// </summary>
		private void MaskedTextBoxKeyPress(Object sender, KeyPressEventArgs e)
		{
			if (e.KeyChar >= '0' && e.KeyChar <= '9' ||
			    e.KeyChar >= 'a' && e.KeyChar <= 'f' ||
			    e.KeyChar >= 'A' && e.KeyChar <= 'F')
			{
				if (Char.IsLower(e.KeyChar))
					e.KeyChar = Char.ToUpper(e.KeyChar);
			}
			else
			{
				e.Handled = true;
				e.KeyChar = (Char) 0;
			}
		}

		/// <summary>
		/// Any property change saves the whole message through the repository. Only Enabled is
		/// copied back to its control, so other properties changed outside this component appear
		/// only after Set is called again. The sender is cast to SendMessage without a check.
		/// </summary>
		private void MessageOnPropertyChanged(Object sender, PropertyChangedEventArgs e)
		{
			if(e.PropertyName == nameof(SendMessage.Enabled))
				_enabledSendingMessageCheckBox.Checked = ((SendMessage) sender).Enabled;

			_repository.Edit((SendMessage) sender);
		}

		private void NumberCanSendingMessageNumericUpDownOnValueChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			// Subtracting one maps the control range 1 to 256 onto 0 to 255, which fits a byte.
			// For example, 256 is stored as 255.
			_message.NumberCan = Convert.ToByte(_numberCanSendingMessageNumericUpDown.Value - 1);
		}

		private void PeriodSendingMessageNumericUpDownOnValueChanged(Object sender, EventArgs e)
		{
			if (_message == null)
				return;

			_message.Period = (Int32) _periodSendingMessageNumericUpDown.Value;
		}

		#endregion

		#region Код, автоматически созданный конструктором

		/// <summary>
		/// Обязательный метод для поддержки конструктора - не изменяйте
		/// содержимое данного метода при помощи редактора кода.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// _tableLayoutPanel
			// 
			_tableLayoutPanel                                = new TableLayoutPanelWithSeparator();
			_identifierSendingMessageLabelTextBox            = new TextBox();
			_identifierSendingMessageMaskedTextBox           = new MaskedTextBox();
			_dataSendingMessageLabelTextBox                  = new TextBox();
			_dataSendingMessageMaskedTextBox                 = new MaskedTextBox();
			_numberCanSendingMessageLabelTextBox             = new TextBox();
			_numberCanSendingMessageNumericUpDown            = new NumericUpDown();
			_enabledSendingMessageLabelTextBox               = new TextBox();
			_enabledSendingMessageCheckBox                   = new CheckBox();
			_gatewaySendingMessageLabelTextBox               = new TextBox();
			_gatewaySendingMessageCheckBox                   = new CheckBox();
			_periodSendingMessageLabelTextBox                = new TextBox();
			_periodSendingMessageNumericUpDown               = new NumericUpDown();
			_countSendingMessageLabelTextBox                 = new TextBox();
			_countSendingMessageNumericUpDown                = new NumericUpDown();
			_tableLayoutPanel.AutoSize                       = true;
			_tableLayoutPanel.Anchor                         = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			_tableLayoutPanel.ColumnCount                    = 3;
			_tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			_tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 4F));
			_tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			_tableLayoutPanel.FirstColumnMinWidth            = 10F;
			_tableLayoutPanel.Margin                         = new Padding(0);
			_tableLayoutPanel.MinimumSize                    = new System.Drawing.Size(50, 25);
			_tableLayoutPanel.RowCount                       = 7;
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
			_tableLayoutPanel.SecondColumnMinWidth           = 10F;
			_tableLayoutPanel.SetSeparator(1);
			// 
			// _identifierSendingMessageLabelTextBox
			// 
			_identifierSendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_identifierSendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_identifierSendingMessageLabelTextBox.Margin = new Padding(0);
			_identifierSendingMessageLabelTextBox.Name       = "_identifierSendingMessageLabelTextBox";
			_identifierSendingMessageLabelTextBox.ReadOnly  = true;
			_identifierSendingMessageLabelTextBox.Text         = "ID";
			// 
			// _identifierSendingMessageMaskedTextBox
			// 
			_identifierSendingMessageMaskedTextBox.AllowPromptAsInput    = true;
			_identifierSendingMessageMaskedTextBox.AsciiOnly             = true;
			_identifierSendingMessageMaskedTextBox.BorderStyle           = BorderStyle.FixedSingle;
			_identifierSendingMessageMaskedTextBox.CutCopyMaskFormat =
				MaskFormat.ExcludePromptAndLiterals;
			_identifierSendingMessageMaskedTextBox.Dock                  = DockStyle.Fill;
			_identifierSendingMessageMaskedTextBox.InsertKeyMode         = InsertKeyMode.Overwrite;
			_identifierSendingMessageMaskedTextBox.Margin                = new Padding(0);
			_identifierSendingMessageMaskedTextBox.Mask                  = "&& && && &&";
			_identifierSendingMessageMaskedTextBox.Name                  = "_identifierSendingMessageMaskedTextBox";
			_identifierSendingMessageMaskedTextBox.TextAlign             = HorizontalAlignment.Center;
			// 
			// _dataSendingMessageLabelTextBox
			// 
			_dataSendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_dataSendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_dataSendingMessageLabelTextBox.Margin = new Padding(0);
			_dataSendingMessageLabelTextBox.Name       = "_dataSendingMessageLabelTextBox";
			_dataSendingMessageLabelTextBox.ReadOnly  = true;
			_dataSendingMessageLabelTextBox.Text         = "Данные";
			// 
			// _dataSendingMessageMaskedTextBox
			// 
			_dataSendingMessageMaskedTextBox.AllowPromptAsInput    = true;
			_dataSendingMessageMaskedTextBox.AsciiOnly             = true;
			_dataSendingMessageMaskedTextBox.BorderStyle           = BorderStyle.FixedSingle;
			_dataSendingMessageMaskedTextBox.CutCopyMaskFormat =
				MaskFormat.ExcludePromptAndLiterals;
			_dataSendingMessageMaskedTextBox.Dock                  = DockStyle.Fill;
			_dataSendingMessageMaskedTextBox.InsertKeyMode         = InsertKeyMode.Overwrite;
			_dataSendingMessageMaskedTextBox.Margin                = new Padding(0);
			_dataSendingMessageMaskedTextBox.Mask                  = "&& && && && && && && &&";
			_dataSendingMessageMaskedTextBox.Name                  = "_dataSendingMessageMaskedTextBox";
			_dataSendingMessageMaskedTextBox.TextAlign             = HorizontalAlignment.Center;
			// 
			// _numberCanSendingMessageLabelTextBox
			// 
			_numberCanSendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_numberCanSendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_numberCanSendingMessageLabelTextBox.Margin = new Padding(0);
			_numberCanSendingMessageLabelTextBox.Name        = "_numberCanSendingMessageLabelTextBox";
			_numberCanSendingMessageLabelTextBox.ReadOnly   = true;
			_numberCanSendingMessageLabelTextBox.Text          = "CAN";
			// 
			// _numberCanSendingMessageNumericUpDown
			// 
			_numberCanSendingMessageNumericUpDown.BorderStyle    = BorderStyle.FixedSingle;
			_numberCanSendingMessageNumericUpDown.Dock           = DockStyle.Fill;
			_numberCanSendingMessageNumericUpDown.Margin         = new Padding(0);
			_numberCanSendingMessageNumericUpDown.Maximum        = 256;
			_numberCanSendingMessageNumericUpDown.Minimum        = 1;
			_numberCanSendingMessageNumericUpDown.Name           = "_periodSendingMessageNumericUpDown";
			// 
			// _enabledSendingMessageLabelTextBox
			// 
			_enabledSendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_enabledSendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_enabledSendingMessageLabelTextBox.Margin = new Padding(0);
			_enabledSendingMessageLabelTextBox.Name       = "_enabledSendingMessageLabelTextBox";
			_enabledSendingMessageLabelTextBox.ReadOnly  = true;
			_enabledSendingMessageLabelTextBox.Text         = "Статус";
			// 
			// _enabledSendingMessageCheckBox
			// 
			_enabledSendingMessageCheckBox.Dock    = DockStyle.Fill;
			_enabledSendingMessageCheckBox.Margin = new Padding(0);
			_enabledSendingMessageCheckBox.Name = "_enabledSendingMessageCheckBox";
			// 
			// _gatewaySendingMessageLabelTextBox
			// 
			_gatewaySendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_gatewaySendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_gatewaySendingMessageLabelTextBox.Margin = new Padding(0);
			_gatewaySendingMessageLabelTextBox.Name       = "_gatewaySendingMessageLabelTextBox";
			_gatewaySendingMessageLabelTextBox.ReadOnly  = true;
			_gatewaySendingMessageLabelTextBox.Text         = "GATEWAY";
			// 
			// _gatewaySendingMessageCheckBox
			// 
			_gatewaySendingMessageCheckBox.Dock    = DockStyle.Fill;
			_gatewaySendingMessageCheckBox.Margin = new Padding(0);
			_gatewaySendingMessageCheckBox.Name = "_gatewaySendingMessageCheckBox";
			// 
			// _periodSendingMessageLabelTextBox
			// 
			_periodSendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_periodSendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_periodSendingMessageLabelTextBox.Margin = new Padding(0);
			_periodSendingMessageLabelTextBox.Name       = "_periodSendingMessageLabelTextBox";
			_periodSendingMessageLabelTextBox.ReadOnly  = true;
			_periodSendingMessageLabelTextBox.Text         = "Период";
			// 
			// _periodSendingMessageNumericUpDown
			// 
			_periodSendingMessageNumericUpDown.BorderStyle    = BorderStyle.FixedSingle;
			_periodSendingMessageNumericUpDown.Dock           = DockStyle.Fill;
			_periodSendingMessageNumericUpDown.Maximum        = new System.Decimal(new Int32[] { Int32.MaxValue, 0, 0, 0 });
			_periodSendingMessageNumericUpDown.Margin         = new Padding(0);
			_periodSendingMessageNumericUpDown.Name           = "_periodSendingMessageNumericUpDown";
			// 
			// _countSendingMessageLabelTextBox
			// 
			_countSendingMessageLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
			_countSendingMessageLabelTextBox.Dock = DockStyle.Fill;
			_countSendingMessageLabelTextBox.Margin = new Padding(0);
			_countSendingMessageLabelTextBox.Name       = "_countSendingMessageLabelTextBox";
			_countSendingMessageLabelTextBox.ReadOnly  = true;
			_countSendingMessageLabelTextBox.Text         = "Количество";
			// 
			// _countSendingMessageNumericUpDown
			// 
			_countSendingMessageNumericUpDown.BorderStyle    = BorderStyle.FixedSingle;
			_countSendingMessageNumericUpDown.Dock           = DockStyle.Fill;
			_countSendingMessageNumericUpDown.Maximum        = new System.Decimal(new Int32[] { Int32.MaxValue, 0, 0, 0 });
			_countSendingMessageNumericUpDown.Margin         = new Padding(0);
			_countSendingMessageNumericUpDown.Name           = "_countSendingMessageNumericUpDown";

			// 
			// SendingMessageComponent
			// 

			_tableLayoutPanel.SuspendLayout();

			_tableLayoutPanel.Controls.Add(_identifierSendingMessageLabelTextBox, 0, 0);
			_tableLayoutPanel.Controls.Add(_identifierSendingMessageMaskedTextBox, 2, 0);
			_tableLayoutPanel.Controls.Add(_dataSendingMessageLabelTextBox, 0, 1);
			_tableLayoutPanel.Controls.Add(_dataSendingMessageMaskedTextBox, 2, 1);
			_tableLayoutPanel.Controls.Add(_numberCanSendingMessageLabelTextBox, 0, 2);
			_tableLayoutPanel.Controls.Add(_numberCanSendingMessageNumericUpDown, 2, 2);
			_tableLayoutPanel.Controls.Add(_enabledSendingMessageLabelTextBox, 0, 3);
			_tableLayoutPanel.Controls.Add(_enabledSendingMessageCheckBox, 2, 3);
			_tableLayoutPanel.Controls.Add(_gatewaySendingMessageLabelTextBox, 0, 4);
			_tableLayoutPanel.Controls.Add(_gatewaySendingMessageCheckBox, 2, 4);
			_tableLayoutPanel.Controls.Add(_periodSendingMessageLabelTextBox, 0, 5);
			_tableLayoutPanel.Controls.                      Add(_periodSendingMessageNumericUpDown, 2, 5);
			_tableLayoutPanel.Controls.Add(_countSendingMessageLabelTextBox, 0, 6);
			_tableLayoutPanel.Controls.Add(_countSendingMessageNumericUpDown, 2, 6);
			_tableLayoutPanel.Size = new System.Drawing.Size(200, 100);
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			Controls.Add(_tableLayoutPanel);
			DoubleBuffered = true;
			Name = "SendingMessageComponent";

			_tableLayoutPanel.ResumeLayout(false);
			_tableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();

		}

		#endregion

		#endregion
	}
}
