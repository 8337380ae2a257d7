/*
 * Builds the general filter settings panel as a 4-column, 6-row table. Rows 0–2 hold the address
 * on/off check box and its template and value inputs, and rows 3–5 do the same for data. Controls
 * go in columns 0, 2 and 3, column 1 is a fixed 4-pixel gap, and each check box spans columns 2–3.
 * Static Setup helpers give each label, check box, masked input and reset button its shared
 * styling. These fields must exist before InitEvents attaches the handlers that copy the masked
 * text into the filter.
 */
#region

using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

#endregion

namespace SyraVik.Workshop.Components.Filters
{
  /// <summary>
  ///   Класс настроек фильтра
  /// </summary>
  public partial class GeneralFilterSettings : FilterSettings
  {
    #region Поля окна

    private TextBox _addressFilterLabelTextBox;

    private CheckBox _enabledAddressFilterCheckBox;

    private TextBox _addressTemplateFilterLabelTextBox;

    /// <summary>
    /// Mask "&amp;&amp; &amp;&amp; &amp;&amp; &amp;&amp;" gives eight character slots in
    /// space-separated pairs; the handler strips spaces and prompts and parses the rest as a 32-bit
    /// hex number.
    /// </summary>
    private MaskedTextBox _addressTemplateFilterMaskedTextBox;

    private Button _resetAddressTemplateFilterButton;

    private TextBox _addressValueFilterLabelTextBox;

    private MaskedTextBox _addressValueFilterMaskedTextBox;

    private Button _resetAddressValueFilterButton;

    private TextBox _dataFilterLabelTextBox;

    private CheckBox _enabledDataFilterCheckBox;

    private TextBox _dataTemplateFilterLabelTextBox;

    /// <summary>
    /// Parsed as a 64-bit hex value after ReversBySegments with segment size 2, the same call SetUI
    /// uses to display it; a blank digit reads as 0.
    /// </summary>
    private MaskedTextBox _dataTemplateFilterMaskedTextBox;

    private Button _resetDataTemplateFilterButton;

    private TextBox _dataValueFilterLabelTextBox;

    /// <summary>
    /// Holds ValueData and is converted the same way as the data template box; its default and
    /// reset text is sixteen zeros.
    /// </summary>
    private MaskedTextBox _dataValueFilterMaskedTextBox;

    private Button _resetDataValueFilterButton;

    #endregion

    #region Инициализация компонентов

    /// <summary>
    ///   Создание и размещение элементов окна
    /// </summary>
    private void InitializeComponent()
    {
      SuspendLayout();

      TableLayoutPanel                    = new TableLayoutPanelWithSeparator();
      _addressFilterLabelTextBox          = new TextBox();
      _enabledAddressFilterCheckBox       = new CheckBox();
      _addressTemplateFilterLabelTextBox  = new TextBox();
      _addressTemplateFilterMaskedTextBox = new MaskedTextBox();
      _resetAddressTemplateFilterButton   = new Button();
      _addressValueFilterLabelTextBox     = new TextBox();
      _addressValueFilterMaskedTextBox    = new MaskedTextBox();
      _resetAddressValueFilterButton      = new Button();
      _dataFilterLabelTextBox             = new TextBox();
      _enabledDataFilterCheckBox          = new CheckBox();
      _dataTemplateFilterLabelTextBox     = new TextBox();
      _dataTemplateFilterMaskedTextBox    = new MaskedTextBox();
      _resetDataTemplateFilterButton      = new Button();
      _dataValueFilterLabelTextBox        = new TextBox();
      _dataValueFilterMaskedTextBox       = new MaskedTextBox();
      _resetDataValueFilterButton         = new Button();

      //Таблица размещения
      TableLayoutPanel.AutoSize    = true;
      TableLayoutPanel.Anchor      = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      TableLayoutPanel.ColumnCount = 4;
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50f));
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 4f));
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50f));
      TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21f));
      TableLayoutPanel.FirstColumnMinWidth = 10f;
      TableLayoutPanel.Margin              = new Padding(0);
      TableLayoutPanel.MinimumSize         = new Size(50, 25);
      TableLayoutPanel.RowCount            = 6;
      for (var row = 0; row < 6; row++)
        TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21f));
      TableLayoutPanel.SecondColumnMinWidth = 10f;
      TableLayoutPanel.SetSeparator(1);

      //Фильтрация адреса
      SetupLabel(_addressFilterLabelTextBox, "AddressFilterLabelTextBox", "Использовать адрес");
      SetupCheckBox(_enabledAddressFilterCheckBox, "EnabledAddressFilterCheckBox");
      SetupLabel(_addressTemplateFilterLabelTextBox, "AddressTemplateFilterLabelTextBox", "Шаблон");
      SetupMaskedTextBox(_addressTemplateFilterMaskedTextBox, "AddressTemplateFilterMaskedTextBox", "&& && && &&");
      SetupResetButton(_resetAddressTemplateFilterButton, "ResetAddressTemplateFilterButton");
      SetupLabel(_addressValueFilterLabelTextBox, "AddressValueFilterLabelTextBox", "Значение");
      SetupMaskedTextBox(_addressValueFilterMaskedTextBox, "AddressValueFilterMaskedTextBox", "&& && && &&");
      SetupResetButton(_resetAddressValueFilterButton, "ResetAddressValueFilterButton");

      //Фильтрация данных
      SetupLabel(_dataFilterLabelTextBox, "DataFilterLabelTextBox", "Использовать данные");
      SetupCheckBox(_enabledDataFilterCheckBox, "EnabledDataFilterCheckBox");
      SetupLabel(_dataTemplateFilterLabelTextBox, "DataTemplateFilterLabelTextBox", "Шаблон");
      SetupMaskedTextBox(_dataTemplateFilterMaskedTextBox, "DataTemplateFilterMaskedTextBox", "&& && && && && && && &&");
      SetupResetButton(_resetDataTemplateFilterButton, "ResetDataTemplateFilterButton");
      SetupLabel(_dataValueFilterLabelTextBox, "DataValueFilterLabelTextBox", "Значение");
      SetupMaskedTextBox(_dataValueFilterMaskedTextBox, "DataValueFilterMaskedTextBox", "&& && && && && && && &&");
      SetupResetButton(_resetDataValueFilterButton, "ResetDataValueFilterButton");

      TableLayoutPanel.SuspendLayout();

      TableLayoutPanel.Controls.Add(_addressFilterLabelTextBox, 0, 0);
      TableLayoutPanel.Controls.Add(_enabledAddressFilterCheckBox, 2, 0);
      TableLayoutPanel.Controls.Add(_addressTemplateFilterLabelTextBox, 0, 1);
      TableLayoutPanel.Controls.Add(_addressTemplateFilterMaskedTextBox, 2, 1);
      TableLayoutPanel.Controls.Add(_resetAddressTemplateFilterButton, 3, 1);
      TableLayoutPanel.Controls.Add(_addressValueFilterLabelTextBox, 0, 2);
      TableLayoutPanel.Controls.Add(_addressValueFilterMaskedTextBox, 2, 2);
      TableLayoutPanel.Controls.Add(_resetAddressValueFilterButton, 3, 2);
      TableLayoutPanel.Controls.Add(_dataFilterLabelTextBox, 0, 3);
      TableLayoutPanel.Controls.Add(_enabledDataFilterCheckBox, 2, 3);
      TableLayoutPanel.Controls.Add(_dataTemplateFilterLabelTextBox, 0, 4);
      TableLayoutPanel.Controls.Add(_dataTemplateFilterMaskedTextBox, 2, 4);
      TableLayoutPanel.Controls.Add(_resetDataTemplateFilterButton, 3, 4);
      TableLayoutPanel.Controls.Add(_dataValueFilterLabelTextBox, 0, 5);
      TableLayoutPanel.Controls.Add(_dataValueFilterMaskedTextBox, 2, 5);
      TableLayoutPanel.Controls.Add(_resetDataValueFilterButton, 3, 5);
      TableLayoutPanel.SetColumnSpan(_enabledAddressFilterCheckBox, 2);
      TableLayoutPanel.SetColumnSpan(_enabledDataFilterCheckBox, 2);
      TableLayoutPanel.Size = new Size(200, 100);

      //Окно
      AutoSize     = true;
      AutoSizeMode = AutoSizeMode.GrowAndShrink;
      Controls.Add(TableLayoutPanel);
      DoubleBuffered = true;
      Name           = "GeneralFilterSettings";

      TableLayoutPanel.ResumeLayout(false);
      TableLayoutPanel.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    /// <summary>
    ///   Настройка поля-подписи
    /// </summary>
    private static void SetupLabel(TextBox textBox, string name, string text)
    {
      textBox.BorderStyle = BorderStyle.FixedSingle;
      textBox.Dock        = DockStyle.Fill;
      textBox.Margin      = new Padding(0);
      textBox.Name        = name;
      // Read-only keeps the captions fixed while they show the same border as the inputs.
      textBox.ReadOnly    = true;
      textBox.Text        = text;
    }

    /// <summary>
    ///   Настройка флажка включения фильтрации
    /// </summary>
    private static void SetupCheckBox(CheckBox checkBox, string name)
    {
      checkBox.Dock   = DockStyle.Fill;
      checkBox.Margin = new Padding(0);
      checkBox.Name   = name;
    }

    /// <summary>
    ///   Настройка поля ввода шаблона/значения
    /// </summary>
    private static void SetupMaskedTextBox(MaskedTextBox maskedTextBox, string name, string mask)
    {
      maskedTextBox.AllowPromptAsInput = true;
      maskedTextBox.AsciiOnly          = true;
      maskedTextBox.BorderStyle        = BorderStyle.FixedSingle;
      // Copied text keeps only the typed characters, without prompts or the separating spaces.
      maskedTextBox.CutCopyMaskFormat  = MaskFormat.ExcludePromptAndLiterals;
      maskedTextBox.Dock               = DockStyle.Fill;
      // Overwrite lets a typed digit replace the one at the caret, so the field keeps its fixed
      // width.
      maskedTextBox.InsertKeyMode      = InsertKeyMode.Overwrite;
      maskedTextBox.Margin             = new Padding(0);
      maskedTextBox.Mask               = mask;
      maskedTextBox.Name               = name;
      maskedTextBox.TextAlign          = HorizontalAlignment.Center;
    }

    /// <summary>
    ///   Настройка кнопки сброса
    /// </summary>
    private static void SetupResetButton(Button button, string name)
    {
      button.Margin    = new Padding(0);
      button.Name      = name;
      button.Padding   = new Padding(0);
      // Fits the 21-pixel fourth column and the 21-pixel rows.
      button.Size      = new Size(20, 20);
      button.Text      = "x";
      button.TextAlign = ContentAlignment.MiddleCenter;
    }

    #endregion
  }
}
