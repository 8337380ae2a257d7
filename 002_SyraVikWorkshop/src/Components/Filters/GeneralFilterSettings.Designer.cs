#region

using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

#endregion

namespace SyraVik.Workshop.Components.Filters
{
  /// <summary>
  ///   Класс настроек фильтра
  /// </summary>
  public partial class GeneralFilterSettings
  {
    #region Вспомогательные методы

    /// <summary>
    ///   Сброс интерфейса
    /// </summary>
    protected override void ResetUI()
    {
      SuspendLayout();
      TableLayoutPanel.SuspendLayout();

      base.ResetUI();

      //Установка шаблонов ввода на исходные позиции
      _addressTemplateFilterMaskedTextBox.Text = new string('F', 8);
      _addressValueFilterMaskedTextBox.Text    = new string('0', 8);
      _dataTemplateFilterMaskedTextBox.Text    = new string('F', 16);
      _dataValueFilterMaskedTextBox.Text       = new string('0', 16);

      //Задание доступности шаблонов
      _resetAddressTemplateFilterButton.Enabled = _addressTemplateFilterMaskedTextBox.Enabled =
                                                    _resetAddressValueFilterButton.Enabled = _addressValueFilterMaskedTextBox.Enabled =
                                                                                               _resetDataTemplateFilterButton.Enabled = _dataTemplateFilterMaskedTextBox.Enabled =
                                                                                                                                          _resetDataValueFilterButton.Enabled = _dataValueFilterMaskedTextBox.Enabled = false;

      TableLayoutPanel.ResumeLayout(false);
      TableLayoutPanel.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    /// <summary>
    ///   Заполнение интерфейса значениями фильтра
    /// </summary>
    protected override void SetUI()
    {
      SuspendLayout();
      TableLayoutPanel.SuspendLayout();

      base.SetUI();

      _addressTemplateFilterMaskedTextBox.Text = ((GeneralFilter)filter).TemplateAddress.ToString("X8");
      _addressValueFilterMaskedTextBox.Text    = ((GeneralFilter)filter).ValueAddress.ToString("X8");
      _dataTemplateFilterMaskedTextBox.Text    = StringHelper.ReversBySegments(((GeneralFilter)filter).TemplateData.ToString("X16"), 2);
      _dataValueFilterMaskedTextBox.Text       = StringHelper.ReversBySegments(((GeneralFilter)filter).ValueData.ToString("X16"), 2);

      //Выбор доступности контролов в зависисмости от значения фильтра
      _enabledAddressFilterCheckBox.Checked = _resetAddressTemplateFilterButton.Enabled = _addressTemplateFilterMaskedTextBox.Enabled =
                                                _resetAddressValueFilterButton.Enabled = _addressValueFilterMaskedTextBox.Enabled = ((GeneralFilter)filter).EnabledAddress;
      _enabledDataFilterCheckBox.Checked = _resetDataTemplateFilterButton.Enabled = _dataTemplateFilterMaskedTextBox.Enabled =
                                             _resetDataValueFilterButton.Enabled = _dataValueFilterMaskedTextBox.Enabled = ((GeneralFilter)filter).EnabledData;

      TableLayoutPanel.ResumeLayout(false);
      TableLayoutPanel.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }

    /// <summary>
    ///   Начальная инициализация событий
    /// </summary>
    private void InitEvents()
    {
      _resetAddressTemplateFilterButton.Click += ResetAddressTemplateFilterButtonOnClick;
      _resetAddressValueFilterButton.Click    += ResetAddressValueFilterButtonOnClick;
      _resetDataTemplateFilterButton.Click    += ResetDataTemplateFilterButtonOnClick;
      _resetDataValueFilterButton.Click       += ResetDataValueFilterButtonOnClick;

      _enabledAddressFilterCheckBox.CheckedChanged += EnabledAddressFilterCheckBoxOnCheckedChanged;
      _enabledDataFilterCheckBox.CheckedChanged    += EnabledDataFilterCheckBoxOnCheckedChanged;

      _addressTemplateFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
      _addressValueFilterMaskedTextBox.KeyPress    += MaskedTextBoxKeyPress;
      _dataTemplateFilterMaskedTextBox.KeyPress    += MaskedTextBoxKeyPress;
      _dataValueFilterMaskedTextBox.KeyPress       += MaskedTextBoxKeyPress;

      _addressTemplateFilterMaskedTextBox.TextChanged += AddressTemplateFilterMaskedTextBoxOnTextChanged;
      _addressValueFilterMaskedTextBox.TextChanged    += AddressValueFilterMaskedTextBoxOnTextChanged;
      _dataTemplateFilterMaskedTextBox.TextChanged    += DataTemplateFilterMaskedTextBoxOnTextChanged;
      _dataValueFilterMaskedTextBox.TextChanged       += DataValueFilterMaskedTextBoxOnTextChanged;
    }

    /// <summary>
    ///   Применить изменения в шаблоне/значении
    /// </summary>
    private void AddressTemplateFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (filter == null) return;

      ((GeneralFilter)filter).TemplateAddress = 
        string.IsNullOrWhiteSpace (_addressTemplateFilterMaskedTextBox.Text.Replace("_", "")) ? 0 :  
      Convert.ToUInt32(_addressTemplateFilterMaskedTextBox.Text.Replace(" ", "").Replace("_", ""), 16);
    }

    /// <summary>
    ///   Применить изменения в шаблоне/значении
    /// </summary>
    private void AddressValueFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (filter == null) return;

      ((GeneralFilter)filter).ValueAddress =   string.IsNullOrWhiteSpace (_addressValueFilterMaskedTextBox.Text.Replace("_", "")) ? 0:  
        Convert.ToUInt32(_addressValueFilterMaskedTextBox.Text.Replace(" ", "").Replace("_", ""), 16);
    }

    /// <summary>
    ///   Применить изменения в шаблоне/значении
    /// </summary>
    private void DataTemplateFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (filter == null) return;

      ((GeneralFilter)filter).TemplateData =  string.IsNullOrWhiteSpace (_dataTemplateFilterMaskedTextBox.Text) ? 0ul:  
        Convert.ToUInt64(StringHelper.ReversBySegments(_dataTemplateFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataTemplateFilterMaskedTextBox.PromptChar, '0'), 2), 16);
    }

    /// <summary>
    ///   Применить изменения в шаблоне/значении
    /// </summary>
    private void DataValueFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
    {
      if (filter == null) return;

      ((GeneralFilter)filter).ValueData = string.IsNullOrWhiteSpace (_dataValueFilterMaskedTextBox.Text) ? 0ul : 
        Convert.ToUInt64(StringHelper.ReversBySegments(_dataValueFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataValueFilterMaskedTextBox.PromptChar, '0'), 2), 16);
    }

    /// <summary>
    ///   Обработка события - вкл/выкл фильтрации адреса
    /// </summary>
    private void EnabledAddressFilterCheckBoxOnCheckedChanged(object sender, EventArgs e)
    {
      if (filter == null) return;

      ((GeneralFilter)filter).EnabledAddress =
        _addressTemplateFilterMaskedTextBox.Enabled =
          _addressValueFilterMaskedTextBox.Enabled =
            _resetAddressValueFilterButton.Enabled = _resetAddressTemplateFilterButton.Enabled =
              _enabledAddressFilterCheckBox.Checked;

      //Шаблон и значение принимаются только при включённой фильтрации
      if (!_enabledAddressFilterCheckBox.Checked) return;
      
      ((GeneralFilter)filter).TemplateAddress = string.IsNullOrWhiteSpace(_addressTemplateFilterMaskedTextBox.Text) ? 0 :
        Convert.ToUInt32(_addressTemplateFilterMaskedTextBox.Text.Replace(" ", ""), 16);
      ((GeneralFilter)filter).ValueAddress    = string.IsNullOrWhiteSpace(_addressValueFilterMaskedTextBox.Text) ? 0 :
        Convert.ToUInt32(_addressValueFilterMaskedTextBox.Text.Replace(" ", ""), 16);
    }

    /// <summary>
    ///   Обработка события - вкл/выкл фильтрации кадра
    /// </summary>
    private void EnabledDataFilterCheckBoxOnCheckedChanged(object sender, EventArgs e)
    {
      if (filter == null) return;

      ((GeneralFilter)filter).EnabledData =
        _dataTemplateFilterMaskedTextBox.Enabled =
          _dataValueFilterMaskedTextBox.Enabled =
            _resetDataTemplateFilterButton.Enabled = _resetDataValueFilterButton.Enabled =
              _enabledDataFilterCheckBox.Checked;

      //Шаблон и значение принимаются только при включённой фильтрации
      if (!_enabledDataFilterCheckBox.Checked) return;

      ((GeneralFilter)filter).TemplateData = string.IsNullOrWhiteSpace(_dataTemplateFilterMaskedTextBox.Text) ? 0ul :
        Convert.ToUInt64(StringHelper.ReversBySegments(_dataTemplateFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataTemplateFilterMaskedTextBox.PromptChar, '0'), 2), 16);
      ((GeneralFilter)filter).ValueData    = string.IsNullOrWhiteSpace(_dataValueFilterMaskedTextBox.Text) ? 0ul :
        Convert.ToUInt64(StringHelper.ReversBySegments(_dataValueFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataValueFilterMaskedTextBox.PromptChar, '0'), 2), 16);

    }

    /// <summary>
    ///   Обработка нажатия на кнопку - сброс шаблона в фильтре
    /// </summary>
    private void ResetAddressTemplateFilterButtonOnClick(object sender, EventArgs e)
    {
      //Возврат шаблона к значению по умолчанию
      _addressTemplateFilterMaskedTextBox.Text = new string('F', 8);
    }

    /// <summary>
    ///   Обработка нажатия на кнопку - сброс значения в фильтре
    /// </summary>
    private void ResetAddressValueFilterButtonOnClick(object sender, EventArgs e)
    {
      //Возврат значения к значению по умолчанию
      _addressValueFilterMaskedTextBox.Text =  new string('0', 8);
    }

    /// <summary>
    ///   Обработка нажатия на кнопку - сброс шаблона в фильтре
    /// </summary>
    private void ResetDataTemplateFilterButtonOnClick(object sender, EventArgs e)
    {
      //Возврат шаблона к значению по умолчанию
      _dataTemplateFilterMaskedTextBox.Text = new string('F', 16);
    }

    /// <summary>
    ///   Обработка нажатия на кнопку - сброс значения в фильтре
    /// </summary>
    private void ResetDataValueFilterButtonOnClick(object sender, EventArgs e)
    {
      //Возврат значения к значению по умолчанию
      _dataValueFilterMaskedTextBox.Text = new string('0', 16);
    }

    #endregion

    #region Конструктор

    /// <summary>
    ///   Конструктор окна
    /// </summary>
    public GeneralFilterSettings ()
    {
      InitializeComponent();
      
      //Инициализация обработчиков событий
      InitEvents();
    }
    #endregion

  }
}
