/*
 * Builds a date-time filter panel with two rows, a start and an end, on top of FilterSettings.
 * Each row has a read-only text box used as a label, a picker showing seconds, and a small "x"
 * button. ResetUI sets both pickers to the bounds of the current day and disables them along with
 * their buttons, while SetUI only wraps the base call. Both methods suspend layout around their
 * changes.
 */
using System;
using System.ComponentModel;

namespace SyraVik.Workshop.Components.Filters
{
	public class DateTimeFilterSettings : FilterSettings
	{
		#region Поля

		#region Управляющие

		/// <summary>
		/// Column 1 of the table is the 4-pixel separator, so labels sit in column 0, pickers in
		/// column 2 and the 20-pixel buttons in column 3.
		/// </summary>
		private System.Windows.Forms.TextBox        _startDateTimeLabelTextBox;
		private System.Windows.Forms.DateTimePicker _startDateTimePicker;
		private System.Windows.Forms.Button         _resetStartDateTimeButton;

		private System.Windows.Forms.TextBox        _endDateTimeLabelTextBox;
		private System.Windows.Forms.DateTimePicker _endDateTimePicker;
		private System.Windows.Forms.Button         _resetEndDateTimeButton;

		#endregion

		#endregion

		#region Конструкторы

		public DateTimeFilterSettings()
		{
			InitializeComponent();
			InitializeEvents();
		}

		#endregion

		#region Методы

		protected override void ResetUI()
		{
			// The panel and its table are suspended together so the base reset and the new picker
			// values cause one layout pass, not one per change. They are resumed in the reverse
			// order.
			SuspendLayout();
			TableLayoutPanel.SuspendLayout();

			base.ResetUI();

			// The start becomes midnight of today and the end becomes 23:59:59 of the same day, so
			// the default range covers exactly one calendar day.
			_startDateTimePicker.Value = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day,  0,  0,  0);
			_endDateTimePicker.Value   = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, 23, 59, 59);

			_startDateTimePicker.Enabled = _resetStartDateTimeButton.Enabled = false;
			_endDateTimePicker.Enabled   = _resetEndDateTimeButton.Enabled   = false;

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

			TableLayoutPanel.ResumeLayout(false);
			TableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}

		private void InitializeEvents()
		{
		}

		private void InitializeComponent()
		{
			SuspendLayout();

			TableLayoutPanel = new TableLayoutPanelWithSeparator();
			_startDateTimeLabelTextBox = new System.Windows.Forms.TextBox();
			_startDateTimePicker = new System.Windows.Forms.DateTimePicker();
			_resetStartDateTimeButton = new System.Windows.Forms.Button();
			_endDateTimeLabelTextBox = new System.Windows.Forms.TextBox();
			_endDateTimePicker = new System.Windows.Forms.DateTimePicker();
			_resetEndDateTimeButton = new System.Windows.Forms.Button();
			// 
			// TableLayoutPanel
			// 
			TableLayoutPanel.AutoSize = true;
			TableLayoutPanel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			TableLayoutPanel.ColumnCount = 4;
			TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 4F));
			TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			TableLayoutPanel.FirstColumnMinWidth = 10F;
			TableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
			TableLayoutPanel.MinimumSize = new System.Drawing.Size(50, 25);
			TableLayoutPanel.RowCount = 2;
			TableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			TableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			TableLayoutPanel.SecondColumnMinWidth = 10F;
			TableLayoutPanel.Size = new System.Drawing.Size(200, 100);
			TableLayoutPanel.SetSeparator(1);
			// 
			// _startDateTimeLabelTextBox
			// 
			_startDateTimeLabelTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			_startDateTimeLabelTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
			_startDateTimeLabelTextBox.Margin = new System.Windows.Forms.Padding(0);
			_startDateTimeLabelTextBox.Name = "StartDateTimeLabelTextBox";
			_startDateTimeLabelTextBox.ReadOnly = true;
			_startDateTimeLabelTextBox.Text = "Начальная дата и время";
			// 
			// _startDateTimePicker
			// 
			_startDateTimePicker.CustomFormat = "dd.MM.yyyy HH:mm:ss";
			_startDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill;
			_startDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			_startDateTimePicker.Name = "StartDateTimePicker";
			_startDateTimePicker.ShowUpDown = true;
			// 
			// _resetStartDateTimeButton
			// 
			_resetStartDateTimeButton.Margin = new System.Windows.Forms.Padding(0);
			_resetStartDateTimeButton.Name = "ResetSourceNndFilterButton";
			_resetStartDateTimeButton.Padding = new System.Windows.Forms.Padding(0);
			_resetStartDateTimeButton.Size = new System.Drawing.Size(20, 20);
			_resetStartDateTimeButton.Text = "x";
			_resetStartDateTimeButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// _endDateTimeLabelTextBox
			// 
			_endDateTimeLabelTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			_endDateTimeLabelTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
			_endDateTimeLabelTextBox.Margin = new System.Windows.Forms.Padding(0);
			_endDateTimeLabelTextBox.Name = "EndDateTimeLabelTextBox";
			_endDateTimeLabelTextBox.ReadOnly = true;
			_endDateTimeLabelTextBox.Text = "Конечная дата и время";
			// 
			// _endDateTimePicker
			// 
			_endDateTimePicker.CustomFormat = "dd.MM.yyyy HH:mm:ss";
			_endDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill;
			_endDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			_endDateTimePicker.Name = "EndDateTimePicker";
			_endDateTimePicker.ShowUpDown = true;
			// 
			// _resetEndDateTimeButton
			// 
			_resetEndDateTimeButton.Margin = new System.Windows.Forms.Padding(0);
			_resetEndDateTimeButton.Name = "ResetEndDateTimeButton";
			_resetEndDateTimeButton.Padding = new System.Windows.Forms.Padding(0);
			_resetEndDateTimeButton.Size = new System.Drawing.Size(20, 20);
			_resetEndDateTimeButton.Text = "x";
			_resetEndDateTimeButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

			TableLayoutPanel.SuspendLayout();

			TableLayoutPanel.Controls.Add(_startDateTimeLabelTextBox, 0, 0);
			TableLayoutPanel.Controls.Add(_startDateTimePicker, 2, 0);
			TableLayoutPanel.Controls.Add(_resetStartDateTimeButton, 3, 0);

			TableLayoutPanel.Controls.Add(_endDateTimeLabelTextBox, 0, 1);
			TableLayoutPanel.Controls.Add(_endDateTimePicker, 2, 1);
			TableLayoutPanel.Controls.Add(_resetEndDateTimeButton, 3, 1);
			TableLayoutPanel.ResumeLayout(false);
			TableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}

		#endregion
	}
}
