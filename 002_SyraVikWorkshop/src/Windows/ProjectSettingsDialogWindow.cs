/*
 * A dialog that edits a copy of the project settings: TCP port, time controller address, time
 * interface and the CAN interface list. Initialize clones the given settings and fills the
 * controls, and each control's change handler writes straight into that clone. Apply hands the
 * clone back as Result, while Cancel just closes, so the caller's object is never modified here.
 * The CAN list is edited in a nested dialog, and when that dialog returns OK the time interface
 * list is rebuilt.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using JetBrains.Annotations;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Properties;
using SyraVik.Workshop.Repositories;
using SyraVik.Workshop.Settings;

namespace SyraVik.Workshop.Windows
{
    public partial class ProjectSettingsDialogWindow : DialogWindow<ProjectSettings>
    {
        public ProjectSettingsDialogWindow()
        {
            InitializeComponent();
        }

        public ProjectSettingsDialogWindow([NotNull] ProjectSettings settings)
            : this()
        {
            Initialize(settings);
        }

        public void Initialize([NotNull] ProjectSettings settings)
        {
            // Runs once per instance, so calling it again with other settings does nothing.
            if (_isInitialized) return;

            _projectSettings = (ProjectSettings) settings.Clone();

            _interfaceSettingsWindow = new InterfacesSettingsWindow();

            SetUI();

            _isInitialized = true;
        }

        private void SetPortTextBox()
        {
            _portTextBox.SuspendLayout();

            _portTextBox.Text = _projectSettings.Port.ToString();

            _portTextBox.ResumeLayout(false);
            _portTextBox.PerformLayout();
        }

        private void SetTimeControllerMaskedTextBox()
        {
            _timeControllerMaskedTextBox.SuspendLayout();

            // When the controller is disabled the box keeps whatever text it had; otherwise it
            // shows two hex digits, e.g. 252 becomes "FC".
            if(_projectSettings.EnabledTimeController)
                _timeControllerMaskedTextBox.Text = _projectSettings.TimeController.ToString("X2");

            _timeControllerMaskedTextBox.ResumeLayout(false);
            _timeControllerMaskedTextBox.PerformLayout();
        }

        private void SetTimeInterfaceComboBox()
        {
            _timeInterfaceComboBox.SuspendLayout();

            _timeInterfaceComboBox.Items.Clear();

            // Items are added in CanInterfaces order, and the selection handler relies on that
            // when it maps the selected index back to an interface.
            foreach(CanInterface canInterface in _projectSettings.CanInterfaces) 
                _timeInterfaceComboBox.Items.Add($"CAN {canInterface.Number + 1}");

            // Matches by text, so TimeInterface 0 selects "CAN 1".
            _timeInterfaceComboBox.SelectedItem = $"CAN {_projectSettings.TimeInterface + 1}";

            _timeInterfaceComboBox.ResumeLayout(false);
            _timeInterfaceComboBox.PerformLayout();
        }

        private void SetUI()
        {
            SuspendLayout();

            SetPortTextBox();
            SetTimeControllerMaskedTextBox();
            SetTimeInterfaceComboBox();

            ResumeLayout(false);
            PerformLayout();
        }

        private void ApplyButtonOnClick([NotNull] object sender, [NotNull] EventArgs e)
        {
            Result = _projectSettings;
            Close();
        }

        private void CancelButtonOnClick([NotNull] object sender, [NotNull] EventArgs e)
        {
            Close();
        }

        private void CanInterfacesSettingsButtonOnClick([NotNull] object sender, [NotNull] EventArgs e)
        {
            _interfaceSettingsWindow.Initialize(new CanInterfaceRepository(_projectSettings.CanInterfaces));
            // Any result other than OK leaves the interface list and the combo box unchanged.
            DialogResult result = _interfaceSettingsWindow.ShowDialog();

            if(result != DialogResult.OK) return;

            _projectSettings.CanInterfaces = _interfaceSettingsWindow.Result.ToArray();

            // Rebuilt so the item order again matches the new array.
            SetTimeInterfaceComboBox();
        }

        private void PortTextBoxOnKeyPress([NotNull] object sender, [NotNull] KeyPressEventArgs e)
        {
            // Marks every other key as handled so it never reaches the box; pasted text is not
            // filtered here.
            if(!Char.IsDigit(e.KeyChar) && e.KeyChar != Convert.ToChar(Keys.Back) && e.KeyChar != Convert.ToChar(Keys.Delete))
                e.Handled = true;
        }

        private void PortTextBoxOnTextChanged([NotNull] object sender, [NotNull] EventArgs e)
        {
            // An empty box stores port 0. Text that does not fit a ushort, such as "70000", fails
            // TryParse and leaves the previous port in place.
            if(_portTextBox.Text == "")
                _projectSettings.Port = 0;
            else if(ushort.TryParse(_portTextBox.Text, out ushort port))
                _projectSettings.Port = port;
        }

        private void TimeControllerMaskedTextBoxOnTextChanged([NotNull] object sender, [NotNull] EventArgs e)
        {
            // An empty box turns the controller off. Hex text such as "FC" gives 252 and turns it
            // on, and text that is not valid hex changes nothing.
            if(string.IsNullOrEmpty(_timeControllerMaskedTextBox.Text))
                _projectSettings.EnabledTimeController = false;
            else if(byte.TryParse(_timeControllerMaskedTextBox.Text, NumberStyles.HexNumber,
                                  CultureInfo.InvariantCulture, out byte timeController))
            {
                _projectSettings.EnabledTimeController = true;
                _projectSettings.TimeController = timeController;
            }
        }

        private void TimeInterfaceComboBoxOnSelectedIndexChanged([NotNull] object sender,
                                                                 [NotNull] EventArgs e)
        {
            // Index -1 means nothing is selected, which turns the time interface off.
            if(_timeInterfaceComboBox.SelectedIndex == -1) _projectSettings.EnabledTimeInterface = false;
            else
            {
                _projectSettings.EnabledTimeInterface = true;

                _projectSettings.TimeInterface =
                    _projectSettings.CanInterfaces[_timeInterfaceComboBox.SelectedIndex].Number;
            }
        }

        private bool _isInitialized;

        /// <summary>
        /// The clone made in Initialize, which every handler edits.
        /// </summary>
        private ProjectSettings _projectSettings;

        /// <summary>
        /// Created once and reused on every click of the interfaces button.
        /// </summary>
        private InterfacesSettingsWindow _interfaceSettingsWindow;
    }
}
